Partial Module WallDesign
    ''' <summary>
    ''' Checks one wall's concrete stresses against two allowable limits for one stage column
    ''' (Count1), writing each step as formula text into the matching report entries. The overload
    ''' in the other file calls it for each active wall and stage, passing the stage number as
    ''' Count1 and that stage's wall factor as DStep. Both limits are built from Fc, a unit length
    ''' and a concrete-code factor, then divided by DStep. Each row of the two soil stress arrays is
    ''' divided by the wall width and compared with one of the limits. The larger ratio raises that
    ''' row's StressCheck and the overall maximum in bx.
    ''' </summary>
    Public Sub HoopCheck_PassStressToCombinedRatios(ByRef DC As WallAnalysis.WallSolver, ByRef Count1 As Integer, ByRef Conc As ConcreteCodeDefaults.ConcreteCode, ByRef DStep As Double, ByRef UnitBasic As ProjectInfoHelper.ProjectInfo2, ByRef VMax As Double, ByRef Wall As Wall, ByRef Ring As WallAnalysis.RetainingWall)
        ' Walls whose WallType equals resource integer 0 are passed over, leaving the report and
        ' StressCheck unchanged.
        If Wall.WallType <> BinaryResources.GetInt(0) Then
            Dim DTi As Double = Wall.Width
            ' Width divides both stresses below, so only widths above resource double 8 are
            ' checked; other walls get no report text.
            If DTi > BinaryResources.GetDouble(8) Then
                Dim Count As Integer
                Dim Ratio As Double, Ratio1 As Double
                ' The stress-based limit starts from Fc times FcTP over resource double 88. The
                ' report prints that same fraction in front of "f'c".
                Dim FcmaxElastic As Double = Wall.Fc, Fcmaxstress As Double = Wall.Fc * Wall.FcTP / BinaryResources.GetDouble(88)
                Dim UnitL As Double = BinaryResources.GetDouble(9)
                ' Both limits are multiplied by UnitL. It is resource double 305 when UnitSystem
                ' equals resource integer 0, and the project's Width otherwise.
                If UnitBasic.UnitSystem = BinaryResources.GetInt(0) Then
                    UnitL = BinaryResources.GetDouble(305)
                Else
                    UnitL = UnitBasic.Width
                End If
                Dim ds, ds1 As Double
                ' By default the elastic limit uses the code's CrackStrainCoefficient and the
                ' stress limit uses AllowCompression.
                ds = Conc.CrackStrainCoefficient
                ds1 = Conc.AllowCompression
                ' Under strength design both factors become resource double 9 divided by gConc, so
                ' gConc must be nonzero here.
                If Conc.UsesStrengthDesign Then
                    ds = BinaryResources.GetDouble(9) / Conc.gConc
                    ds1 = BinaryResources.GetDouble(9) / Conc.gConc
                End If

                ' For example, Fc 30, UnitL 1.0, ds 0.45 and DStep 1.5 give 30 × 1.0 × 0.45 / 1.5
                ' = 9. A larger DStep therefore lowers both allowable stresses.
                FcmaxElastic *= UnitL * ds / DStep
                Fcmaxstress *= UnitL * ds1 / DStep
                Dim CurrentRatio As Double
                ' When MyXML already has as many rows as SoilStressAp it is used as it is.
                ' Otherwise the Else branch resizes it first and then writes the same output.
                If DC.RES.MyXML.GetUpperBound(BinaryResources.GetInt(1)) = DC.RES.SoilStressAp.GetUpperBound(BinaryResources.GetInt(1)) Then
                    ' One pass per SoilStressAp row, all in column Count1. EL(Count) is the value
                    ' printed after "D=" for that row.
                    For Count = BinaryResources.GetInt(1) To DC.RES.SoilStressAp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        DC.RES.MyXML(Count, Count1).Add_SimpleText("D=" & Math.Round(DC.RES.EL(Count), BinaryResources.GetInt(2)) & UnitBasic.Panel)
                        DC.RES.MyXML(Count, Count1).Add_SimpleEqual("W", "=", Math.Round(DTi, BinaryResources.GetInt(2)), UnitBasic.Panel)

                        ' This block only reports how the limits are formed. Strength design shows
                        ' them with gConc, while the other path shows CrackStrainCoefficient and
                        ' AllowCompression. Printed values are rounded to resource integer 2
                        ' digits, but the checks use the unrounded values.
                        If Conc.UsesStrengthDesign Then
                            DC.RES.MyXML(Count, Count1).Add_FractionOneByTwoExtended("e", "c", "f'c", "cMax", "", "Ixx", "", "", GeometryHelpers.ConfigTextNine, "gConc", "", Math.Round(FcmaxElastic, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)), Math.Round(Conc.gConc, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "f'c", Math.Round(Wall.FcTP / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "f'c", "cMax", "", "Ixx", "", "", GeometryHelpers.ConfigTextNine, "gConc", "", Math.Round(Fcmaxstress, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Wall.FcTP / BinaryResources.GetDouble(88) * Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)), Math.Round(Conc.gConc, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                        Else
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "c", GeometryHelpers.ConfigTextTwo, "cMax", "", "f'c", "cMax", "", "Ixx", "", "", Math.Round(FcmaxElastic, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Conc.CrackStrainCoefficient, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)))
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "f'c", GeometryHelpers.ConfigTextTwo, "tMax", "", Math.Round(Wall.FcTP / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "f'c", "cMax", "", "Ixx", "", "", Math.Round(Fcmaxstress, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Conc.AllowCompression, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Wall.FcTP / BinaryResources.GetDouble(88) * Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)))
                        End If
                        ' CurrentRatio is reset for each row so a ratio from an earlier row cannot
                        ' leak into this one.
                        CurrentRatio = BinaryResources.GetDouble(8)
                        ' Both stresses are divided by the wall width. For example, a SoilStressAp
                        ' of 120 with a width of 0.4 gives a Ratio of 300.
                        Ratio = DC.RES.SoilStressAp(Count, Count1) / (DTi)
                        Ratio1 = DC.RES.SoilStressAq(Count, Count1) / (DTi)

                        DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("\(f_c\)" & GeometryHelpers.ConfigTextFour, "=", "", "", "", "W", "=", "", Math.Round(Ratio, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(DC.RES.SoilStressAp(Count, Count1), BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(DTi, BinaryResources.GetInt(2)))
                        DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("\(f_c\)" & GeometryHelpers.ConfigTextFour, "", "", "", "", "W", "=", "", Math.Round(Ratio1, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(DC.RES.SoilStressAq(Count, Count1), BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(DTi, BinaryResources.GetInt(2)))
                        ' The limit is chosen by the ratio's value. At or below resource double 8
                        ' it is the elastic limit, above it the stress limit. For example, a Ratio
                        ' of 300 against a Fcmaxstress of 600 gives a CurrentRatio of 0.5.
                        If Ratio <= BinaryResources.GetDouble(8) Then

                            CurrentRatio = Math.Abs(Ratio / FcmaxElastic)

                            DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("C.R", "=", GeometryHelpers.ConfigTextFour, "=", "", "e", "c", "", Math.Round(CurrentRatio, BinaryResources.GetInt(2)), "", Math.Round(Ratio, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(FcmaxElastic, BinaryResources.GetInt(2)))
                        Else
                            CurrentRatio = Math.Abs(Ratio / Fcmaxstress)

                            DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("C.R", "=", GeometryHelpers.ConfigTextFour, "=", "", "e", "f'c", "", Math.Round(CurrentRatio, BinaryResources.GetInt(2)), "", Math.Round(Ratio, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Fcmaxstress, BinaryResources.GetInt(2)))
                        End If
                        ' The second stress picks its limit by the same rule, and CurrentRatio
                        ' keeps the larger of the two. For example, a Ratio1 of −90 against a
                        ' FcmaxElastic of 9 gives 10, which replaces 0.5. Only the first ratio
                        ' gets its own C.R line in the report.
                        If Ratio1 <= BinaryResources.GetDouble(8) Then
                            CurrentRatio = Math.Max(CurrentRatio, Math.Abs(Ratio1 / FcmaxElastic))
                        Else
                            CurrentRatio = Math.Max(CurrentRatio, Math.Abs(Ratio1 / Fcmaxstress))
                        End If

                        '-------------------Stress Check
                        DC.RES.MyXML(Count, Count1).Add_SimpleEqual("Check OF INTERRACTION Equation :", "", Math.Round(DC.RES.StressCheck(Count, Count1), BinaryResources.GetInt(2)), "")
                        ' The comparison uses the StressCheck value printed just above, which has
                        ' not been updated yet. So the failure note appears only when this check
                        ' raises that value.
                        If CurrentRatio > DC.RES.StressCheck(Count, Count1) Then
                            DC.RES.MyXML(Count, Count1).Add_SimpleText("(Design Check Failed When C.R. > 1)")
                        End If
                        ' StressCheck keeps the running maximum for this row and stage across
                        ' every call. bx keeps the largest StressCheck seen over all rows.
                        DC.RES.StressCheck(Count, Count1) = Math.Max(DC.RES.StressCheck(Count, Count1), CurrentRatio)
                        DC.RES.bx = Math.Max(DC.RES.bx, DC.RES.StressCheck(Count, Count1))


                    Next
                Else
                    ' Brings MyXML's row bound in line with SoilStressAp before the per-row output
                    ' is written. The loop indexes both arrays with the same Count.
                    FormulaFormatting.FractionBuilder.RedimPreserveMyXML(DC.RES.MyXML, DC.RES.SoilStressAp.GetUpperBound(BinaryResources.GetInt(1)))
                    For Count = BinaryResources.GetInt(1) To DC.RES.SoilStressAp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        ' From here on, each row gets the same report text and ratio logic as the
                        ' matching-size branch above.
                        DC.RES.MyXML(Count, Count1).Add_SimpleText("D=" & Math.Round(DC.RES.EL(Count), BinaryResources.GetInt(2)) & UnitBasic.Panel)
                        DC.RES.MyXML(Count, Count1).Add_SimpleEqual("W", "=", Math.Round(DTi, BinaryResources.GetInt(2)), UnitBasic.Panel)

                        If Conc.UsesStrengthDesign Then
                            DC.RES.MyXML(Count, Count1).Add_FractionOneByTwoExtended("e", "c", "f'c", "cMax", "", "Ixx", "", "", GeometryHelpers.ConfigTextNine, "gConc", "", Math.Round(FcmaxElastic, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)), Math.Round(Conc.gConc, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "f'c", Math.Round(Wall.FcTP / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "f'c", "cMax", "", "Ixx", "", "", GeometryHelpers.ConfigTextNine, "gConc", "", Math.Round(Fcmaxstress, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Wall.FcTP / BinaryResources.GetDouble(88) * Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)), Math.Round(Conc.gConc, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                        Else
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "c", GeometryHelpers.ConfigTextTwo, "cMax", "", "f'c", "cMax", "", "Ixx", "", "", Math.Round(FcmaxElastic, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Conc.CrackStrainCoefficient, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)))
                            DC.RES.MyXML(Count, Count1).Add_FractionTwoByOneExtended("e", "f'c", GeometryHelpers.ConfigTextTwo, "tMax", "", Math.Round(Wall.FcTP / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "f'c", "cMax", "", "Ixx", "", "", Math.Round(Fcmaxstress, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(Conc.AllowCompression, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Wall.FcTP / BinaryResources.GetDouble(88) * Wall.Fc * UnitL, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(DStep, BinaryResources.GetInt(2)))
                        End If
                        CurrentRatio = BinaryResources.GetDouble(8)
                        ' The width divisor is the same for every row, so rows differ only through
                        ' the two stress arrays.
                        Ratio = DC.RES.SoilStressAp(Count, Count1) / (DTi)
                        Ratio1 = DC.RES.SoilStressAq(Count, Count1) / (DTi)

                        DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("\(f_c\)" & GeometryHelpers.ConfigTextFour, "=", "", "", "", "W", "=", "", Math.Round(Ratio, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(DC.RES.SoilStressAp(Count, Count1), BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(DTi, BinaryResources.GetInt(2)))
                        DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("\(f_c\)" & GeometryHelpers.ConfigTextFour, "", "", "", "", "W", "=", "", Math.Round(Ratio1, BinaryResources.GetInt(2)), UnitBasic.Grade, Math.Round(DC.RES.SoilStressAq(Count, Count1), BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(DTi, BinaryResources.GetInt(2)))
                        ' The same threshold chooses between the elastic and stress limits as in
                        ' the matching-size branch.
                        If Ratio <= BinaryResources.GetDouble(8) Then

                            CurrentRatio = Math.Abs(Ratio / FcmaxElastic)

                            DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("C.R", "=", GeometryHelpers.ConfigTextFour, "=", "", "e", "c", "", Math.Round(CurrentRatio, BinaryResources.GetInt(2)), "", Math.Round(Ratio, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(FcmaxElastic, BinaryResources.GetInt(2)))
                        Else
                            CurrentRatio = Math.Abs(Ratio / Fcmaxstress)

                            DC.RES.MyXML(Count, Count1).Add_TwoParameterFractionExtended("C.R", "=", GeometryHelpers.ConfigTextFour, "=", "", "e", "f'c", "", Math.Round(CurrentRatio, BinaryResources.GetInt(2)), "", Math.Round(Ratio, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Fcmaxstress, BinaryResources.GetInt(2)))
                        End If
                        If Ratio1 <= BinaryResources.GetDouble(8) Then
                            CurrentRatio = Math.Max(CurrentRatio, Math.Abs(Ratio1 / FcmaxElastic))
                        Else
                            CurrentRatio = Math.Max(CurrentRatio, Math.Abs(Ratio1 / Fcmaxstress))
                        End If

                        '-------------------Stress Check
                        DC.RES.MyXML(Count, Count1).Add_SimpleEqual("Check OF INTERRACTION Equation :", "", Math.Round(DC.RES.StressCheck(Count, Count1), BinaryResources.GetInt(2)), "")
                        ' As above, the note depends on the earlier StressCheck, not on whether
                        ' the ratio itself passes a fixed bound.
                        If CurrentRatio > DC.RES.StressCheck(Count, Count1) Then
                            DC.RES.MyXML(Count, Count1).Add_SimpleText("(Design Check Failed When C.R. > 1)")
                        End If
                        DC.RES.StressCheck(Count, Count1) = Math.Max(DC.RES.StressCheck(Count, Count1), CurrentRatio)
                        ' bx is only ever raised here, so it ends holding the worst ratio over
                        ' every row, stage and wall passed in.
                        DC.RES.bx = Math.Max(DC.RES.bx, DC.RES.StressCheck(Count, Count1))


                    Next
                End If
            End If
        End If
    End Sub
End Module
