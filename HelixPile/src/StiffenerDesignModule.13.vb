Partial Module StiffenerDesignModule


    Partial Public Class StiffenerDesigner


        ''' <summary>
        ''' Uses the same two-stage search as the ASD version, with literal steps. The weld size Dp
        ''' is tried at a base value plus 0.125·i for i = 0 to 20, leaving with Exit For on the
        ''' first pass. Then the plate thickness rises by 0.0625 per step until OK. Its parameters
        ''' are handed to CheckEndPlateWeldLRFD in the same order they arrive.
        ''' </summary>
        Public Sub AutoDesignWeldedEndPlateLRFD(ByRef Bolt As SteelConnection.ConnectionInput _
                                                 , ByVal tf As Double _
                                                 , ByVal twc As Double _
                                                 , ByVal d0 As Double _
                                                 , ByVal x As Double _
                                                 , ByVal y As Double _
                                                 , ByVal FyCol As Double _
                                                 , ByVal FyBeam As Double _
                                                 , ByRef Column As SteelConnection.ConnectionResults _
                                                 , ByRef OKDesigned As Boolean)

            Dim TextPlate As String = ""

            Dim TextPlate1 As String = ""

            Dim TextPlate2 As String = ""

            EndPlateSizeLimits(Bolt)


            ' Dpmin is the trial plate thickness and starts at 0.5. It only increases.
            Dim Dpmin As Double = 0.5

            Dim Dp As Double


            For i = 0 To 20


                ' Example: at i = 3 the trial weld size is the stored base plus 0.375.
                Dp = BinaryResources.GetDouble(3064) + 0.125 * i

                ' 0.125 / 24 * 12 evaluates to 0.0625. The plate is kept at least that much
                ' thicker than the trial weld, and the larger of the two values wins.
                If Dpmin < Dp + 0.125 / 24 * 12 Then
                    Dpmin = Dp + 0.125 / 24 * 12
                End If


                ' Dpmin goes in as the plate thickness and Dp as the weld size. Each call also
                ' adds its own warning lines.
                CheckEndPlateWeldLRFD(Bolt, tf, twc, d0, x, y, FyCol, FyBeam, Dpmin, Dp, Column, OKDesigned)

                If Bolt.PlateMaterial.WeldsOK Then
                    TextPlate1 = "  Âçâàðêè øàãîì " & System.Math.Round(Bolt.PlateMaterial.Weld, 3) & " äþéìà.  "
                    Exit For
                Else
                    TextPlate1 = "  Äëÿ âûáðàííîãî øàãà ñâàðêè " & System.Math.Round(Bolt.PlateMaterial.Weld, 3) & " äþéìà.  "
                    TextPlate2 = "  Ïðèìåìòå áîëüøóþ ñâàðêó äâóìÿ ñëîÿìè. "
                End If

            Next

            Dim na As Integer


            ' If no weld size passed, T is not set here and the summary reports whatever T already
            ' held.
            If Bolt.PlateMaterial.WeldsOK = True Then
                Bolt.PlateMaterial.T = Dpmin
                ' There are 61 trials, each adding 0.0625 before checking. If none passes, T ends
                ' at Dpmin + 61 × 0.0625 = Dpmin + 3.8125.
                For na = 0 To 60
                    Bolt.PlateMaterial.T = Bolt.PlateMaterial.T + 0.125 / 24 * 12

                    ' The weld size passed here is the stored PlateMaterial.Weld, not the last Dp
                    ' tried.
                    CheckEndPlateWeldLRFD(Bolt, tf, twc, d0, x, y, FyCol, FyBeam, Bolt.PlateMaterial.T, Bolt.PlateMaterial.Weld, Column, OKDesigned)
                    If Bolt.PlateMaterial.OK Then
                        TextPlate2 = "  Òîëùèíà ïëàñòèíû  " & System.Math.Round(Bolt.PlateMaterial.T, 3) & " äþéìà.  "
                        Exit For
                    Else
                        TextPlate2 = "  Òîëùèíà ïëàñòèíû  " & System.Math.Round(Bolt.PlateMaterial.T, 3) & " äþéìà.  "
                        TextPlate2 &= "  Çàïèñàòü îáúÿñíèòåëüíóþ çàïèñêó î ðàçìåðàõ ÏÊ  "
                    End If

                Next


            End If

            TextPlate = TextPlate & TextPlate1 & TextPlate2

            ' W and B are rounded to 2 decimals and T to 4 in the summary line.
            TextPlate = TextPlate & "Ðàçìåð ïëàñòèíû Â õ Ä = " & System.Math.Round(Bolt.PlateMaterial.W, 2) & " X " & System.Math.Round(Bolt.PlateMaterial.B, 2) & " X " & System.Math.Round(Bolt.PlateMaterial.T, 4) & " äþéìà.  "
            Column.TextWarnings.Add(TextPlate)
        End Sub

        ''' <summary>
        ''' Raises the plate's W and B to at least the projected section size plus 2 in each
        ''' direction; values already larger are kept. Example: depth 12 with a 30° angle gives D1 =
        ''' 12 / 0.866 ≈ 13.86, so W must be at least about 15.86. With any SectionIndex other than
        ''' 1 or 2, D1 and B1 stay 0 and the minimum is just 2.
        ''' </summary>
        Public Sub EndPlateSizeLimits(ByRef Bolt As SteelConnection.ConnectionInput)
            Dim B1 As Double
            Dim D1 As Double
            Dim bf As Double = Bolt.SecondaryBeam.bf
            Dim D As Double = Bolt.SecondaryBeam.D

            '(8.20)
            If Bolt.SecondaryBeam.Type = 1 _
            OrElse Bolt.SecondaryBeam.Type = 5 Then
                ' For secondary-beam types 1 and 5 the width is taken equal to the depth.
                bf = D

            End If


            '(8.21a)
            If Bolt.SectionIndex = 1 Then

                ' CDbl of a True flag is −1, which negates the angle. The cosine is unchanged by
                ' that, and a False flag gives cos 0 = 1.
                D1 = D / System.Math.Cos(CDbl(Bolt.HasWebStiffener) * Bolt.PlateGap * System.Math.PI / 180)

                B1 = bf / System.Math.Cos(CDbl(Bolt.HasFlangeStiffener) * Bolt.PlateOffset * System.Math.PI / 180)

            ElseIf Bolt.SectionIndex = 2 Then

                ' Index 2 swaps the roles: bf sets the W limit and D sets the B limit.
                D1 = bf / System.Math.Cos(CDbl(Bolt.HasFlangeStiffener) * Bolt.PlateOffset * System.Math.PI / 180)

                B1 = D / System.Math.Cos(CDbl(Bolt.HasWebStiffener) * Bolt.PlateGap * System.Math.PI / 180)
            End If

            If Bolt.PlateMaterial.W < D1 + 2 Then
                Bolt.PlateMaterial.W = D1 + 2

            End If

            If Bolt.PlateMaterial.B < B1 + 2 Then
                Bolt.PlateMaterial.B = B1 + 2
            End If

            ' Rounding is applied after the limits, so a stored value can sit up to 0.005 below
            ' the computed minimum.
            Bolt.PlateMaterial.W = System.Math.Round(Bolt.PlateMaterial.W, 2)
            Bolt.PlateMaterial.B = System.Math.Round(Bolt.PlateMaterial.B, 2)

        End Sub

        ''' <summary>
        ''' Checks the weld and the base metal. The weld stress combines bending and shear as a
        ''' root-sum-square plus a further term, and is compared with an allowable capped by both
        ''' yield stresses. The base-metal stress comes from StressinBasePlateWeld. It sets WeldsOK
        ''' and OK, stores the stresses in BasePlateRes, and adds a warning line for each check.
        ''' FyCol is used as a dimension input to the weld-group functions and as the starting value
        ''' of BeamWidthTake.
        ''' </summary>
        Public Sub CheckEndPlateWeldASD(ByRef Bolt As SteelConnection.ConnectionInput, ByVal tf As Double, ByVal twc As Double, ByVal d0 As Double _
                                              , ByVal x As Double, ByVal y As Double, ByVal FyCol As Double, ByVal FyBeam As Double, ByVal Dp As Double, ByVal a As Double, ByRef Column As SteelConnection.ConnectionResults)

            Bolt.PlateMaterial.OK = True
            Dim BeamWidth As Double = Bolt.Beam.bf
            Dim Sxx As Double
            Dim Syy As Double
            Dim Fbend As Double
            Dim Fshear As Double
            Dim BeamWidthTake As Double = FyCol

            ' With multiple beams the width is multiplied by nBeams, and BeamWidthTake drops by
            ' one PlateThickness per extra beam. Example: 3 beams with PlateThickness 0.5 give
            ' FyCol − 1.0.
            If Bolt.UseMultipleBeams = True Then
                BeamWidth = Bolt.Beam.bf * Bolt.nBeams
                BeamWidthTake = FyCol - (Bolt.nBeams - 1) * Bolt.PlateThickness
            End If

            Dim vweldcoef As Double
            ' Any WeldDesignation other than 0 or 1 leaves the allowable at 0. Any positive weld
            ' stress then fails.
            Select Case Bolt.WeldDesignation
                Case 0
                    vweldcoef = 1850
                Case 1
                    vweldcoef = 1863
            End Select

            ' The allowable is the smallest of the designation value and the stored factor times
            ' the plate Fy and the beam Fy.
            vweldcoef = System.Math.Min(vweldcoef, BinaryResources.GetDouble(22) * Bolt.PlateMaterial.Fy)
            vweldcoef = System.Math.Min(vweldcoef, BinaryResources.GetDouble(22) * Bolt.Beam.Fy)


            Sxx = SxxWeldsEndPlate(FyCol, BeamWidthTake, BeamWidth, a)

            Syy = SyyWeldsEndPlate(FyCol, FyBeam, BeamWidth, a)

            Fbend = FBendingPlateWeld(tf, twc, Sxx, Syy)

            Fshear = FshearPlateWeld(x, d0, FyCol, FyBeam, BeamWidth, a)
            '(19)
            Dim Rnw As Double
            ' Rnw is the magnitude of y when y is below the stored threshold, and the threshold
            ' itself otherwise.
            If y < BinaryResources.GetDouble(8) Then
                Rnw = System.Math.Abs(y)
            Else
                Rnw = BinaryResources.GetDouble(8)
            End If

            ' Example: Fbend 300 and Fshear 400 give 500, and Rnw is added on top.
            Dim fweld As Double = (Fbend ^ 2 + Fshear ^ 2) ^ (1 / 2) + Rnw

            ' A weld failure clears both flags. The base-metal branch further down can never set
            ' OK back to true, because it also requires WeldsOK.
            If fweld > vweldcoef Then
                Bolt.PlateMaterial.WeldsOK = False

                Bolt.PlateMaterial.OK = False

                Column.TextWarnings.Add("Âûáåðèòå øàã êàòåòà  áîëüøå ÷åì " & System.Math.Round(a, 3) & " äþéìà. Êàòåòû øàãà " & System.Math.Round(fweld / vweldcoef, 3))

            Else

                Bolt.PlateMaterial.WeldsOK = True

                Column.TextWarnings.Add("Øàã êàòåòà " & System.Math.Round(a, 3) & " äþéìà åñòü îò îäíîãî êàòåòà " & System.Math.Round(fweld / vweldcoef, 3))
            End If
            ' The stresses and ratio are stored whether the weld passes or fails, so reports show
            ' the last trial's numbers.
            Column.BasePlateRes.WeldStress = fweld
            Column.BasePlateRes.WeldsStressMax = vweldcoef
            Column.BasePlateRes.WeldStressRatio = fweld / vweldcoef

            ' The base-metal limit is a stored factor times the plate Fy. The base stress depends
            ' on fweld, the weld size a and the plate thickness Dp.
            Dim FmaxBase As Double = BinaryResources.GetDouble(234) * Bolt.PlateMaterial.Fy

            Dim FBAse As Double = StressinBasePlateWeld(Bolt, FyBeam, FyCol, Dp, fweld, a, BeamWidth)
            Column.BasePlateRes.BendingStress = FBAse
            Column.BasePlateRes.BendingStressMax = FmaxBase
            ' OK ends true only when the base stress is within the limit and the welds passed; the
            ' other two cases leave it false.
            If FBAse > FmaxBase Then
                Bolt.PlateMaterial.OK = False
                Column.TextWarnings.Add("Íàïðÿæåíèå â îñíîâíîì ìåòàëëå " & System.Math.Round(FBAse, 2) & " ïñè âûøå äîïóñòèìîãî " & System.Math.Round(FmaxBase, 2) & " ïñè.")

            ElseIf Bolt.PlateMaterial.WeldsOK Then
                Bolt.PlateMaterial.OK = True
                Column.TextWarnings.Add("Íàïðÿæåíèå  " & Dp & " â îñíîâíîì ìåòàëëå " & System.Math.Round(FBAse, 2) & " ïñè ìåíüøå äîïóñòèìîãî " & System.Math.Round(FmaxBase, 2) & " ïñè.")

            Else
                Bolt.PlateMaterial.OK = False

                Column.TextWarnings.Add("Íàïðÿæåíèå â îñíîâíîì ìåòàëëå " & System.Math.Round(FBAse, 2) & " ïñè âûøå äîïóñòèìîãî " & System.Math.Round(FmaxBase, 2) & " ïñè.")

            End If

        End Sub

    End Class

End Module
