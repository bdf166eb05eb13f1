Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports System.Math
Imports System.Drawing.Drawing2D
Imports Word = Microsoft.Office.Interop.Word
Imports DevExpress.XtraReports.UI
Imports Convert = System.Convert
Imports System.Security.AccessControl
Imports GeometryLibNet
Imports Region = System.Drawing.Region
Imports System.Text

Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes the shear areas of a steel section about two axes, the factor by which shear
        ''' reduces moment capacity, and a buckling-curve index, and writes each step of working
        ''' into the FractionBuilder pi1 as it goes. Every method branches on SecI.Type, and a type
        ''' it does not handle keeps the initial return value. Displayed numbers are rounded to
        ''' pi2.Precision or pi2.Alignment, but the values returned are never rounded. The buckling
        ''' curve depends on the rolled/welded flag, Is_F_Curve, flange thickness against a
        ''' unit-scaled limit, and a prefix test on the section name.
        ''' </summary>
        Public Function HK2021_ShearArea_Avx(ByRef SecI As SteelBeamXml.SteelBeamSection, ByRef pi1 As FormulaFormatting.FractionBuilder, ByRef pi2 As ProjectInfoHelper.ProjectInfo2) As Double
            ' Any SecI.Type other than 0–3 skips the Select, so the function returns this zero.
            HK2021_ShearArea_Avx = 0
            Select Case SecI.Type
                Case 0
                    ' Type 0 takes the gross area, subtracts a multiple of bf·tf, and adds a web
                    ' strip (tw plus the same multiple of k − tf) times tf.
                    HK2021_ShearArea_Avx = SecI.A - BinaryResources.GetDouble(11) * SecI.bf * SecI.tf + (SecI.tw + BinaryResources.GetDouble(11) * (SecI.k - SecI.tf)) * SecI.tf
                    ' The report shows A, the flange term and the web term, each rounded
                    ' separately, so their displayed sum can differ from the displayed result in
                    ' the last digit.
                    pi1.Add_ThreeParameterAdd(TextDecoder.Decode("", 57541), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 60495), TextDecoder.Decode("", 60686), "", TextDecoder.Decode("", 60959), TextDecoder.Decode("", 62307), "", "", TextDecoder.Decode("", 61863), TextDecoder.Decode("", 62904), "", "", Math.Round(SecI.A, pi2.Precision), Math.Round(BinaryResources.GetDouble(11) * SecI.bf * SecI.tf, pi2.Precision), Math.Round((SecI.tw + BinaryResources.GetDouble(11) * (SecI.k - SecI.tf)) * SecI.tf, pi2.Precision), CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), TextDecoder.Decode("", 59117))

                    ' tw·T is a lower bound. With tw = 10 and T = 500 the bound is 5000, so a
                    ' formula value of 4200 becomes 5000 and a value of 5600 stays 5600.
                    HK2021_ShearArea_Avx = Math.Max(HK2021_ShearArea_Avx, SecI.tw * SecI.T)
                    pi1.Add_TwoParameterMultiply(TextDecoder.Decode("", 60495), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 61467), TextDecoder.Decode("", 59849), TextDecoder.Decode("", 61557), "", CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), "")
                Case 3
                    ' Type 3 repeats the type 0 formula except that (k − tf) is not multiplied by
                    ' the GetDouble(11) constant. Edits to either branch must be checked against
                    ' the other.
                    HK2021_ShearArea_Avx = SecI.A - BinaryResources.GetDouble(11) * SecI.bf * SecI.tf + (SecI.tw + (SecI.k - SecI.tf)) * SecI.tf
                    ' This call differs from the type 0 report only in one label argument and the
                    ' value of the web term.
                    pi1.Add_ThreeParameterAdd(TextDecoder.Decode("", 57541), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 60495), TextDecoder.Decode("", 60686), "", TextDecoder.Decode("", 60959), TextDecoder.Decode("", 62307), "", "", TextDecoder.Decode("", 61863), TextDecoder.Decode("", 62530), "", "", Math.Round(SecI.A, pi2.Precision), Math.Round(BinaryResources.GetDouble(11) * SecI.bf * SecI.tf, pi2.Precision), Math.Round((SecI.tw + (SecI.k - SecI.tf)) * SecI.tf, pi2.Precision), CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), TextDecoder.Decode("", 59117))

                    HK2021_ShearArea_Avx = Math.Max(HK2021_ShearArea_Avx, SecI.tw * SecI.T)
                    pi1.Add_TwoParameterMultiply(TextDecoder.Decode("", 60495), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 61467), TextDecoder.Decode("", 59849), TextDecoder.Decode("", 61557), "", CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), "")

                Case 2
                    ' Type 2 gives A the share D/(bf + D), so bf + D must be nonzero. For example,
                    ' A = 100, D = 300 and bf = 100 give 100·300/400 = 75.
                    HK2021_ShearArea_Avx = SecI.A * SecI.D / (SecI.bf + SecI.D)
                    pi1.Add_TwoParameterFraction(TextDecoder.Decode("", 62062), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 62350), TextDecoder.Decode("", 60686), TextDecoder.Decode("", 62083), TextDecoder.Decode("", 60504), CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), "")
                Case 1
                    ' Type 1 takes a fixed fraction of A, the ratio of the GetDouble(111) and
                    ' GetDouble(10) constants, and uses no dimensions.
                    HK2021_ShearArea_Avx = BinaryResources.GetDouble(111) * SecI.A / BinaryResources.GetDouble(10)
                    pi1.Add_TwoParameterMultiply(TextDecoder.Decode("", 60944), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 62744), "", TextDecoder.Decode("", 60495), TextDecoder.Decode("", 60686), CStr(Math.Round(HK2021_ShearArea_Avx, pi2.Precision)), "")

            End Select
        End Function
        ''' <summary>
        ''' The counterpart of HK2021_ShearArea_Avx for the other axis, with the same type dispatch
        ''' and report pattern. Types 0 and 3 share one formula here. For type 2 the two shear areas
        ''' split A exactly. With A = 100, D = 300 and bf = 100 this gives Avy = 25 against Avx =
        ''' 75, and 25 + 75 = 100.
        ''' </summary>
        Private Function HK2021_ShearArea_Avy(ByRef SecI As SteelBeamXml.SteelBeamSection, ByRef pi1 As FormulaFormatting.FractionBuilder, ByRef pi2 As ProjectInfoHelper.ProjectInfo2) As Double
            HK2021_ShearArea_Avy = 0
            Select Case SecI.Type
                Case 0
                    ' For example, A = 10000, T = 500 and tw = 10 give 10000 − 5000 = 5000.
                    HK2021_ShearArea_Avy = SecI.A - SecI.T * SecI.tw
                    pi1.Add_TwoParameterSubtract(TextDecoder.Decode("", 57965), TextDecoder.Decode("", 61616), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60006), TextDecoder.Decode("", 57759), TextDecoder.Decode("", 57462), CStr(Math.Round(HK2021_ShearArea_Avy, pi2.Precision)), TextDecoder.Decode("", 63724))
                Case 3
                    HK2021_ShearArea_Avy = SecI.A - SecI.T * SecI.tw
                    pi1.Add_TwoParameterSubtract(TextDecoder.Decode("", 57965), TextDecoder.Decode("", 61616), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60006), TextDecoder.Decode("", 57759), TextDecoder.Decode("", 57462), CStr(Math.Round(HK2021_ShearArea_Avy, pi2.Precision)), TextDecoder.Decode("", 63724))
                Case 2
                    HK2021_ShearArea_Avy = SecI.A * SecI.bf / (SecI.bf + SecI.D)
                    pi1.Add_TwoParameterFraction(TextDecoder.Decode("", 62270), TextDecoder.Decode("", 61616), TextDecoder.Decode("", 60314), TextDecoder.Decode("", 60006), TextDecoder.Decode("", 59482), TextDecoder.Decode("", 62430), CStr(Math.Round(HK2021_ShearArea_Avy, pi2.Precision)), "")
                Case 1
                    ' Type 1 uses the GetDouble(11) constant here, where Avx uses GetDouble(111),
                    ' so both axes share the denominator GetDouble(10) but not the multiplier.
                    HK2021_ShearArea_Avy = BinaryResources.GetDouble(11) * SecI.A / BinaryResources.GetDouble(10)
                    pi1.Add_TwoParameterMultiply(TextDecoder.Decode("", 61499), TextDecoder.Decode("", 57927), TextDecoder.Decode("", 60062), "", TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60006), CStr(Math.Round(HK2021_ShearArea_Avy, pi2.Precision)), "")
            End Select
        End Function

        ''' <summary>
        ''' Returns the GetDouble(8) constant while Vz stays within the GetDouble(111) multiple of
        ''' Vd. Above that it returns (c·Vz/Vd − c′)^c, built from BinaryResources constants.
        ''' axis_str is appended to the shear labels so one routine can report either axis.
        ''' </summary>
        Private Function HK2021_ReductionInMomentCap_DueToShear(ByRef Vz As Double, ByRef Vd As Double, ByRef pi1 As FormulaFormatting.FractionBuilder, ByRef axis_str As String) As Double

            HK2021_ReductionInMomentCap_DueToShear = BinaryResources.GetDouble(8)
            ' The heading is written before either branch, so it appears in the report whatever
            ' the outcome.
            pi1.Add_SimpleText(TextDecoder.Decode("", 59107))
            If Vz <= BinaryResources.GetDouble(111) * Vd Then
                HK2021_ReductionInMomentCap_DueToShear = BinaryResources.GetDouble(8)
                ' The report prints the integer GetInt(1) as the result, not the Double that is
                ' returned.
                pi1.Add_TwoParameterMultiply(TextDecoder.Decode("", 62854), TextDecoder.Decode("", 62026) & axis_str, TextDecoder.Decode("", 60186), "", TextDecoder.Decode("", 59611), TextDecoder.Decode("", 58336) & axis_str, CStr(BinaryResources.GetInt(1)), "")
            Else
                ' Vd is a divisor only on this branch. The comparison above does not guard against
                ' Vd = 0.
                HK2021_ReductionInMomentCap_DueToShear = (BinaryResources.GetDouble(11) * Vz / Vd - BinaryResources.GetDouble(9)) ^ BinaryResources.GetDouble(11)
                ' With no ProjectInfo2 argument, the displayed factor is rounded to GetInt(2)
                ' places.
                pi1.Add_ParenthesesTwoParameterFractionMergeParameterParPower(TextDecoder.Decode("", 60638), TextDecoder.Decode("", 58336) & axis_str, TextDecoder.Decode("", 63699), TextDecoder.Decode("", 62026) & axis_str, "", TextDecoder.Decode("", 59611), TextDecoder.Decode("", 58336) & axis_str, "", TextDecoder.Decode("", 60362), TextDecoder.Decode("", 62604), "", TextDecoder.Decode("", 62103), CStr(Math.Round(HK2021_ReductionInMomentCap_DueToShear, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60874))
            End If
        End Function

        ''' <summary>
        ''' Returns an integer that indexes BucklingCurve. Every path shown returns GetInt(0),
        ''' GetInt(2), GetInt(3) or GetInt(15), and each of those has a label set below, so the
        ''' final lookup always finds text. Types 1 and 2 depend only on IsTubeSection, type 3 is
        ''' fixed, and type 0 depends on IsRollOrWeld, Is_F_Curve, tf and the section name.
        ''' </summary>
        Private Function HK2021_ReturnBucklingCurve(ByRef SecI As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByVal IsRollOrWeld As Boolean, ByRef pi2 As ProjectInfoHelper.ProjectInfo2, ByRef pi1 As FormulaFormatting.FractionBuilder, ByRef Is_F_Curve As Boolean, ByRef IsTubeSection As Boolean) As Integer
            HK2021_ReturnBucklingCurve = BinaryResources.GetInt(0)
            ' The array has GetInt(16) slots, and only the indices the method can return are given
            ' labels.
            Dim BucklingCurve(BinaryResources.GetInt(16) - 1) As String
            BucklingCurve(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57923)
            BucklingCurve(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63501)
            BucklingCurve(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61962)
            BucklingCurve(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61093)
            BucklingCurve(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58795)
            Dim Limited_tf As Double = BinaryResources.GetDouble(15)
            Dim Limited_tf_MaxFor_Curve_C As Double = BinaryResources.GetDouble(85)
            Dim scale_factor_unit As Double
            ' The thickness limits are held in the GetInt(3) unit system. For any other system
            ' they are scaled by the ratio of MaterialTable Dx entries, where the entry index is
            ' pi2.UnitSystem − GetInt(0).
            If pi2.UnitSystem <> BinaryResources.GetInt(3) Then
                scale_factor_unit = MaterialTable(BinaryResources.GetInt(0)).Dx / MaterialTable(pi2.UnitSystem - BinaryResources.GetInt(0)).Dx
                Limited_tf = Limited_tf * scale_factor_unit
                Limited_tf_MaxFor_Curve_C = Limited_tf_MaxFor_Curve_C * scale_factor_unit
            End If

            pi1.Add_SimpleText(TextDecoder.Decode("", 58013))

            Select Case SecI.Type
                Case 0
                    ' Within type 0, each of the four combinations of IsRollOrWeld and Is_F_Curve
                    ' splits at tf ≤ Limited_tf. The thicker flange always moves to a different
                    ' curve, and the name-prefix test can move it once more.
                    If IsRollOrWeld = False Then
                        If Is_F_Curve = False Then
                            pi1.Add_SimpleText(TextDecoder.Decode("", 60771))
                            If SecI.tf <= Limited_tf Then
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(0)
                                If SecI.Section.StartsWith(TextDecoder.Decode("", 62912)) Then
                                    pi1.Add_SimpleText(TextDecoder.Decode("", 61286))
                                    HK2021_ReturnBucklingCurve = BinaryResources.GetInt(3)
                                End If
                                ' The limit shown here is Limited_tf_MaxFor_Curve_C, while the
                                ' test uses Limited_tf. Changing one constant alters the report
                                ' and the decision independently.
                                pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 58222) & CStr(Math.Round(Limited_tf_MaxFor_Curve_C, pi2.Alignment)))
                            Else
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(3)
                                If SecI.Section.StartsWith(TextDecoder.Decode("", 62912)) Then
                                    pi1.Add_SimpleText(TextDecoder.Decode("", 61286))
                                    HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                                End If
                                pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 60820) & CStr(Math.Round(Limited_tf_MaxFor_Curve_C, pi2.Alignment)))
                            End If
                        Else

                            pi1.Add_SimpleText(TextDecoder.Decode("", 62708))
                            If SecI.tf <= Limited_tf Then
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(3)
                                pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 58222) & CStr(Math.Round(Limited_tf_MaxFor_Curve_C, pi2.Alignment)))
                            Else
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                                pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 60820) & CStr(Math.Round(Limited_tf_MaxFor_Curve_C, pi2.Alignment)))
                            End If
                        End If
                    ElseIf Is_F_Curve = False Then
                        pi1.Add_SimpleText(TextDecoder.Decode("", 61808))
                        If SecI.tf <= Limited_tf Then
                            HK2021_ReturnBucklingCurve = BinaryResources.GetInt(3)
                            If SecI.Section.StartsWith(TextDecoder.Decode("", 62912)) Then
                                pi1.Add_SimpleText(TextDecoder.Decode("", 61286))
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                            End If
                            ' In the IsRollOrWeld = True branches, the displayed limit is the same
                            ' Limited_tf that the test uses.
                            pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 58222) & CStr(Math.Round(Limited_tf, pi2.Alignment)))
                        Else
                            HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                            If SecI.Section.StartsWith(TextDecoder.Decode("", 62912)) Then
                                pi1.Add_SimpleText(TextDecoder.Decode("", 61286))
                                HK2021_ReturnBucklingCurve = BinaryResources.GetInt(15)
                            End If
                            pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 60820) & CStr(Math.Round(Limited_tf, pi2.Alignment)))
                        End If
                    Else
                        pi1.Add_SimpleText(TextDecoder.Decode("", 61121))
                        If SecI.tf <= Limited_tf Then
                            HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                            pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 58222) & CStr(Math.Round(Limited_tf, pi2.Alignment)))
                        Else
                            HK2021_ReturnBucklingCurve = BinaryResources.GetInt(15)
                            pi1.Add_SimpleEqual(TextDecoder.Decode("", 63128), TextDecoder.Decode("", 58129), CStr(Math.Round(SecI.tf, pi2.Alignment)), pi2.Finish & TextDecoder.Decode("", 60820) & CStr(Math.Round(Limited_tf, pi2.Alignment)))
                        End If
                    End If
                Case 2
                    ' Flange thickness and the rolled/welded flag play no part for this type, and
                    ' no tf comparison is written to the report.
                    If IsTubeSection Then
                        HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                    Else
                        HK2021_ReturnBucklingCurve = BinaryResources.GetInt(0)
                    End If

                Case 1
                    If IsTubeSection Then
                        HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
                    Else
                        HK2021_ReturnBucklingCurve = BinaryResources.GetInt(0)
                    End If
                Case 3
                    ' Type 3 always gets GetInt(2), with no explanatory lines before the final
                    ' label.
                    HK2021_ReturnBucklingCurve = BinaryResources.GetInt(2)
            End Select

            ' Appends the label of the chosen curve, so the report ends with the curve name
            ' whichever branch ran.
            pi1.Add_SimpleText(TextDecoder.Decode("", 63059) & BucklingCurve(HK2021_ReturnBucklingCurve))
        End Function

    End Class
End Module
