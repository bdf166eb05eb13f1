' Sets the per-stage spring values of a wall solver and routes strip surcharges to footing side
' walls. Each Drive_ or Resist_ routine writes R(MyN) for stage MyN from the spring's Sa, So or Sp
' values, multiplied by its IsActive flag and made non-negative with Math.Abs. The left side (-1)
' writes the ActiveSprings A/B arrays and the right side (+1) writes the PassiveSprings arrays;
' any other MySide value changes nothing. Drive_KaMult rescales R values that an earlier routine
' has already set. The surcharge routines pick the surcharges that apply to each footing side wall
' and pass them one at a time to Calculate_StripSurcharge.
Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' Wall side of the spring routines (MySide). -1 is the first side, as the block model's
        ''' Drive_KaKo reads its DrivingSide; the other side takes the opposite sign.
        ''' </summary>
        Public Enum udtSoilDirectionType As Integer
            MyLeft = -1
            MyRight = 1
        End Enum

        Public Shared Sub AdjustAtRestSoilPressuresDueToSoilCodeSoilSprings(ByRef w As HelixPile.WallAnalysis.WallSolver,
                                                                            ByRef MyN As Integer, ByRef LF As Double)
            ' Scales the So value of stage MyN by LF in place for all four spring arrays, from
            ' node 0 through GetNd() inclusive. Repeated calls compound, so two calls with LF =
            ' 1.5 leave So at 2.25 times its start. Any routine below that reads So sees the
            ' scaled value only if it runs after this one.
            For I As Integer = 0 To w.GetNd()
                w.ActiveSpringsA(I).So(MyN) *= LF
                w.ActiveSpringsB(I).So(MyN) *= LF
                w.PassiveSpringsA(I).So(MyN) *= LF
                w.PassiveSpringsB(I).So(MyN) *= LF
            Next
        End Sub

        Public Shared Sub Drive_KaKo(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer, ByRef RAT_KaKo As Double)
            Dim I As Integer
            ' R interpolates linearly from Sa toward So by RAT_KaKo. For example, Sa = 10, So = 20
            ' and RAT_KaKo = 0.25 give 10 + 0.25 × (20 − 10) = 12.5. A ratio of 0 gives Sa and a
            ' ratio of 1 gives So. An IsActive of 0 makes R zero.
            If MySide = udtSoilDirectionType.MyLeft Then
                For I = 0 To MyW.NodeCount
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs((MyW.ActiveSpringsA(I).Sa(MyN) + RAT_KaKo * (MyW.ActiveSpringsA(I).So(MyN) - MyW.ActiveSpringsA(I).Sa(MyN))) * MyW.ActiveSpringsA(I).IsActive(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs((MyW.ActiveSpringsB(I).Sa(MyN) + RAT_KaKo * (MyW.ActiveSpringsB(I).So(MyN) - MyW.ActiveSpringsB(I).Sa(MyN))) * MyW.ActiveSpringsB(I).IsActive(MyN))
                Next
                ' After the loop, the B spring at the last node (NodeCount) is forced to zero on
                ' this side, overriding the value the loop just wrote there. Every full-range
                ' routine below does the same.
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                For I = 0 To MyW.NodeCount
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs((MyW.PassiveSpringsA(I).Sa(MyN) + RAT_KaKo * (MyW.PassiveSpringsA(I).So(MyN) - MyW.PassiveSpringsA(I).Sa(MyN))) * MyW.PassiveSpringsA(I).IsActive(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs((MyW.PassiveSpringsB(I).Sa(MyN) + RAT_KaKo * (MyW.PassiveSpringsB(I).So(MyN) - MyW.PassiveSpringsB(I).Sa(MyN))) * MyW.PassiveSpringsB(I).IsActive(MyN))
                Next
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub
        Public Shared Sub Drive_KaMult(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer, ByRef LF As Double)
            Dim I As Integer
            ' Reads the R values already in place, so it must run after a routine that set R for
            ' this stage and side. Math.Abs keeps the result non-negative even for a negative LF;
            ' for example, LF = −1.5 on R = 4 gives 6.
            If MySide = udtSoilDirectionType.MyLeft Then
                For I = 0 To MyW.NodeCount
                    ' IsActive is not applied here. Nodes that an earlier routine zeroed therefore
                    ' stay at zero, and any other R value is scaled regardless of its flag.
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(LF * MyW.ActiveSpringsA(I).R(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(LF * MyW.ActiveSpringsB(I).R(MyN))
                Next
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                For I = 0 To MyW.NodeCount
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(LF * MyW.PassiveSpringsA(I).R(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(LF * MyW.PassiveSpringsB(I).R(MyN))
                Next
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub
        Public Shared Sub Drive_Ko(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer)
            Dim I As Integer
            If MySide = udtSoilDirectionType.MyLeft Then
                ' R is the plain So value, gated by IsActive, at every node from 0 to NodeCount.
                For I = 0 To MyW.NodeCount
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).So(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).So(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN))
                Next
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                For I = 0 To MyW.NodeCount
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).So(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).So(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN))
                Next
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub
        Public Shared Sub Drive_Ka(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer, ByRef Itop As Integer, ByRef Ibot As Integer)
            Dim I As Integer
            ' Only nodes Itop through Ibot are written. At Itop only the B spring is set and at
            ' Ibot only the A spring. Nodes outside the range, the A spring at Itop and the B
            ' spring at Ibot keep whatever R they held before. When Ibot ≤ Itop + 1 the interior
            ' loop does not run.
            If MySide = udtSoilDirectionType.MyLeft Then
                I = Itop
                MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).Sa(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN))
                For I = Itop + 1 To Ibot - 1
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).Sa(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).Sa(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN))
                Next
                I = Ibot
                MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).Sa(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN))
                ' The last B spring is zeroed only when Ibot equals the upper bound of RES.EL.
                ' With a shorter range, the previous R there is left as it was.
                If (MyW.RES.EL.GetUpperBound(0) = Ibot) Then
                    MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
                End If
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                I = Itop
                MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).Sa(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN))
                For I = Itop + 1 To Ibot - 1
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).Sa(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).Sa(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN))
                Next
                I = Ibot
                MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).Sa(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN))
                If (MyW.RES.EL.GetUpperBound(0) = Ibot) Then
                    MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
                End If
            End If
        End Sub
        Public Shared Sub Resist_Kp(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer, ByRef Itop As Integer, ByRef Ibot As Integer)
            Dim I As Integer
            ' Same Itop..Ibot pattern as Drive_Ka, but it uses Sp. Unlike Drive_Ka, the B spring
            ' at NodeCount is zeroed unconditionally, even when Ibot stops above the bottom.
            If MySide = udtSoilDirectionType.MyLeft Then
                I = Itop
                MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).Sp(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN))
                For I = Itop + 1 To Ibot - 1
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).Sp(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).Sp(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN))
                Next
                I = Ibot
                MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).Sp(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN))
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                I = Itop
                MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).Sp(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN))
                For I = Itop + 1 To Ibot - 1
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).Sp(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).Sp(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN))
                Next
                I = Ibot
                MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).Sp(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN))
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub
        Public Shared Sub Resist_Ko(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MyMult As Double, ByVal MySide As Integer)
            Dim I As Integer
            ' R is So × IsActive × MyMult, made positive, at every node. For example, So = 8,
            ' IsActive = 1 and MyMult = 0.5 give R = 4.
            If MySide = udtSoilDirectionType.MyLeft Then
                For I = 0 To MyW.NodeCount
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs(MyW.ActiveSpringsA(I).So(MyN) * MyW.ActiveSpringsA(I).IsActive(MyN) * MyMult)
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs(MyW.ActiveSpringsB(I).So(MyN) * MyW.ActiveSpringsB(I).IsActive(MyN) * MyMult)
                Next
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If MySide = udtSoilDirectionType.MyRight Then
                For I = 0 To MyW.NodeCount
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs(MyW.PassiveSpringsA(I).So(MyN) * MyW.PassiveSpringsA(I).IsActive(MyN) * MyMult)
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs(MyW.PassiveSpringsB(I).So(MyN) * MyW.PassiveSpringsB(I).IsActive(MyN) * MyMult)
                Next
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub

        Public Shared Sub Resist_KoKp(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MySide As Integer, ByRef RAT_KpKo As Double)
            Dim I As Integer


            ' R interpolates linearly from So toward Sp by RAT_KpKo. For example, So = 20, Sp = 60
            ' and RAT_KpKo = 0.5 give 20 + 0.5 × 40 = 40. A ratio of 0 reproduces Resist_Ko with a
            ' multiplier of 1, and a ratio of 1 reproduces the Sp values at every node.
            If (MySide = udtSoilDirectionType.MyLeft) Then
                For I = 0 To MyW.NodeCount
                    MyW.ActiveSpringsA(I).R(MyN) = Math.Abs((MyW.ActiveSpringsA(I).So(MyN) + RAT_KpKo * (MyW.ActiveSpringsA(I).Sp(MyN) - MyW.ActiveSpringsA(I).So(MyN))) * MyW.ActiveSpringsA(I).IsActive(MyN))
                    MyW.ActiveSpringsB(I).R(MyN) = Math.Abs((MyW.ActiveSpringsB(I).So(MyN) + RAT_KpKo * (MyW.ActiveSpringsB(I).Sp(MyN) - MyW.ActiveSpringsB(I).So(MyN))) * MyW.ActiveSpringsB(I).IsActive(MyN))
                Next
                MyW.ActiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
            If (MySide = udtSoilDirectionType.MyRight) Then
                For I = 0 To MyW.NodeCount
                    MyW.PassiveSpringsA(I).R(MyN) = Math.Abs((MyW.PassiveSpringsA(I).So(MyN) + RAT_KpKo * (MyW.PassiveSpringsA(I).Sp(MyN) - MyW.PassiveSpringsA(I).So(MyN))) * MyW.PassiveSpringsA(I).IsActive(MyN))
                    MyW.PassiveSpringsB(I).R(MyN) = Math.Abs((MyW.PassiveSpringsB(I).So(MyN) + RAT_KpKo * (MyW.PassiveSpringsB(I).Sp(MyN) - MyW.PassiveSpringsB(I).So(MyN))) * MyW.PassiveSpringsB(I).IsActive(MyN))
                Next
                MyW.PassiveSpringsB(MyW.NodeCount).R(MyN) = 0.0#
            End If
        End Sub

        Public Shared Sub CalculateStripSurchargesOnFootingSideWalls(ByRef MyN As Integer, ByRef F As FootingModule.Footing,
                                                                     ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                                     ByRef P3 As CountryLookup.ProjectModel,
                                                                     ByRef UserSoilCase1 As Integer, ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                                     ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double)


            ' Nothing is done when the footing is inactive in stage MyN or the design section has
            ' no surcharges.
            If (F.IsActive(MyN) = False OrElse DS.Surcharges.Count = 0) Then
                Return
            End If
            Dim BX As Double() = Nothing, BY As Double() = Nothing
            F.GenerateCoordinatePath(BX, BY)
            Dim UB = BX.GetUpperBound(0)
            ReDim Preserve BX(UB + 1)
            ReDim Preserve BY(UB + 1)
            BX(UB + 1) = BX(0)
            BY(UB + 1) = BY(0)

            ' Only the X component of the footing's driving direction for this stage is used. It
            ' is passed to every wall as its driving side.
            Dim DRX As Integer = GetFootingDrivingDirectionsXY(F, MyN).X


            For Each PW As FootingModule.FootingLink In F.FootingLinks ' - Side walls
                Dim BFANG As Double
                ' The side wall angle is taken from the Thickness field of the first wall result's
                ' RES, as the code reads it.
                If (PW.RES.Count > 0) Then
                    BFANG = PW.RES(0).RES.Thickness
                Else
                    BFANG = FindAnglefromX(PW.N1, PW.N2) - Math.PI / 2.0#
                End If


                For Each W As WallAnalysis.WallSolver In PW.RES
                    Dim L As New List(Of SurchargeCalculations.Surcharge)
                    ' Walls with |cos(BFANG)| < 0.25 receive no surcharges. That range is BFANG
                    ' within about 14.5 degrees of ±π/2.
                    If (Math.Abs(Math.Cos(BFANG)) >= 0.25) Then
                        ' A positive cosine collects active surcharges that start left of the wall
                        ' (X1 < wall X). Otherwise it collects those that end right of it (X2 >
                        ' wall X). For example, with the wall at X = 10, a surcharge from 4 to 8
                        ' is kept only in the positive-cosine case. The list is rebuilt for each
                        ' wall, so walls do not share selections.
                        If Math.Cos(BFANG) > 0.0# Then 'Add surcharges to left
                            For Each U As SurchargeCalculations.Surcharge In DS.Surcharges
                                If U.IsActive(MyN) AndAlso U.X1 < W.XCoordinate Then L.Add(U)
                            Next
                        Else
                            For Each U As SurchargeCalculations.Surcharge In DS.Surcharges
                                If U.IsActive(MyN) AndAlso U.X2 > W.XCoordinate Then L.Add(U)
                            Next
                        End If
                        If L.Count > 0 Then

                            Dim XML As New FormulaFormatting.FractionBuilder
                            ' The boring is taken at the wall's own X coordinate, so walls along
                            ' the same footing can draw on different soil profiles.
                            Dim MYB = DS.BoringAtX(W.XCoordinate, MyN, MySoils)
                            Dim Eco As String
                            ' The call passes fixed flags: field surcharges are not added as
                            ' vertical load, field surcharges are ignored, rigidity equations are
                            ' off, and XML recording is off. No log file is passed. Eco is
                            ' declared but never assigned before it goes in ByRef.
                            Calculate_StripSurcharges(MyN, W, DS.Stages(MyN), DS, TempUserCode, UserSoilCase1, Eco,
                                                      DRX,
                                                      UseStandardFactorB, StandardFactor, False, True, False, False, XML,
                                                      DS.OptUseDistributionSurchargeApproachLEM, MYB, MySoils, Nothing, P3, L)


                        End If
                    End If


                Next
            Next

        End Sub

        Public Shared Sub Calculate_StripSurcharges(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings,
                                                    ByRef DS As SummaryTableBuilder.DesignSection, ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                    ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
                                                    ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double,
                                                    AddFieldSurchargesAsVerticalToWallB As Boolean, IgnoreFieldSurcargesB As Boolean,
                                                    ByRef UseRigidityEquationsB As Boolean,
                                                    ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                    ByRef OptUseDistributionApproach As Integer,
                                                    ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                    ByRef MyScratch As FileUtilities.LogFile,
                                                    ByRef P3 As CountryLookup.ProjectModel,
                                                    ByRef L As List(Of SurchargeCalculations.Surcharge))

            ' An empty list returns at once, before any per-surcharge work.
            If L.Count = 0 Then Return

            Dim MySl As Double = Math.Max(MyST.mElasticLoads, 0.0#)
            Dim I As Integer
            Dim Eq_B As Boolean = UseRigidityEquationsB
            For I = 0 To L.Count - 1 'include all surcharges or user selected wall side.

                Calculate_StripSurcharge(MyN, MyW, MyST, DS, TempUserCode, SoilCase1,
                                         EchoString, DR_Side, UseStandardFactorB, StandardFactor,
                                         AddFieldSurchargesAsVerticalToWallB, IgnoreFieldSurcargesB, Eq_B,
                                         OptRecordXML, MyXML, OptUseDistributionApproach, MyB, MySoils, L(I), I, MyST.mElasticLoads, MyScratch, P3)

            Next I

        End Sub

    End Class
End Module
