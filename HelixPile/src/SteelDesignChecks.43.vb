Option Strict Off
Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Bending counterpart of the compression web routine. It uses a unit-scaled reference
        ''' stress and LambdaP0CLs3 = Sqrt(KSigma0 / tfEpislon), builds three limits from resource
        ''' coefficients 1018 to 1020, then classes a slenderness ratio band by band. The result is
        ''' set through the function name, and the unit ratio uses the table field d. tfEpislon
        ''' carries the yield strength and section06 the unit system. Axial_stress, when above
        ''' resource double 8, switches to the flange-outstand ratio.
        ''' </summary>
        Private Function EC7_Classify_WebClass_Bending(ByRef A As SteelBeamXml.SteelBeamSection, ByRef tfEpislon As Double, ByRef section06 As Integer, ByRef designDoc As FormulaFormatting.FractionBuilder, ByRef designP As ProjectInfoHelper.ProjectInfo2, Optional ByRef Axial_stress As Double = 0, Optional ByVal infoStrHeader As String = "Web ") As Integer
            Dim ifEqsatisfied As Double
            Dim ifCls1 As Double
            Dim ifCls2 As Double
            Dim LambdaP As Double
            Dim KSigma0 As Double = BinaryResources.GetDouble(1017)
            Dim LambdaP0CLs3 As Double
            ' The default result is assigned first, so the final Else branch only writes report
            ' text and returns resource int 0.
            EC7_Classify_WebClass_Bending = BinaryResources.GetInt(0)
            ' This follows the same unit rule as the compression routine, but with MaterialTable
            ' field d: the entry at resource int 0 divided by the entry indexed by section06 minus
            ' resource int 0.
            If section06 <> BinaryResources.GetInt(3) Then
                KSigma0 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(section06 - BinaryResources.GetInt(0)).d
            End If
            ' A tfEpislon of zero or a negative quotient gives a non-finite or NaN root; NaN
            ' limits make every band test false, so the default result comes back.
            LambdaP0CLs3 = Sqrt(KSigma0 / tfEpislon)
            With designDoc
                .Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 58459), "", "", TextDecoder.Decode("", 60796), TextDecoder.Decode("", 59450), "", CStr(Round(LambdaP0CLs3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61537), Round(KSigma0, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(tfEpislon, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            End With
            ' Each limit is its resource coefficient times LambdaP0CLs3, so all three move
            ' together when fy or the unit system changes.
            ifEqsatisfied = BinaryResources.GetDouble(1018) * LambdaP0CLs3
            ifCls1 = BinaryResources.GetDouble(1019) * LambdaP0CLs3
            ifCls2 = BinaryResources.GetDouble(1020) * LambdaP0CLs3
            With designDoc
                .Add_TwoParameterMultiply(infoStrHeader & TextDecoder.Decode("", 59215), TextDecoder.Decode("", 58162), TextDecoder.Decode("", 59600), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Round(ifEqsatisfied, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57986))
            End With
            With designDoc
                .Add_TwoParameterMultiply(infoStrHeader & TextDecoder.Decode("", 57749), TextDecoder.Decode("", 62902), TextDecoder.Decode("", 62960), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Round(ifCls1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57986))
            End With
            With designDoc
                .Add_TwoParameterMultiply(infoStrHeader & TextDecoder.Decode("", 57752), TextDecoder.Decode("", 59810), TextDecoder.Decode("", 62446), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Round(ifCls2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57986))
            End With

            LambdaP = A.T / A.tw
            ' Flange path: with bf 200 and Axial_stress 10 the ratio is 20 - c, where c is
            ' resource double 11; the web path keeps A.T / A.tw.
            If Axial_stress > BinaryResources.GetDouble(8) Then
                LambdaP = (A.bf - BinaryResources.GetDouble(11) * Axial_stress) / Axial_stress

                With designDoc
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59645), "", TextDecoder.Decode("", 58637), "", "", TextDecoder.Decode("", 63354), "", "", CStr(Round(LambdaP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61537), Round(A.T, designP.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tw, designP.Alignment))
                End With
            Else
                With designDoc
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59683), "", TextDecoder.Decode("", 57756), "", "", TextDecoder.Decode("", 63354), TextDecoder.Decode("", 61810), "", CStr(Round(LambdaP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61537), Round(A.T, designP.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tw, designP.Alignment))
                End With
            End If

            ' The bands match the compression routine. Above ifEqsatisfied up to ifCls1 gives
            ' resource int 3, up to ifCls2 gives resource int 2, and above ifCls2 gives resource
            ' int 15.
            If LambdaP > ifEqsatisfied And LambdaP <= ifCls1 Then
                EC7_Classify_WebClass_Bending = BinaryResources.GetInt(3)

                With designDoc
                    .Add_SimpleText(TextDecoder.Decode("", 58396) & infoStrHeader & TextDecoder.Decode("", 58038) & infoStrHeader & TextDecoder.Decode("", 60751))
                End With
            ElseIf LambdaP > ifCls1 And LambdaP <= ifCls2 Then
                EC7_Classify_WebClass_Bending = BinaryResources.GetInt(2)

                With designDoc
                    .Add_SimpleText(TextDecoder.Decode("", 58396) & infoStrHeader & TextDecoder.Decode("", 61989) & infoStrHeader & TextDecoder.Decode("", 62350))
                End With
            ElseIf LambdaP > ifCls2 Then
                EC7_Classify_WebClass_Bending = BinaryResources.GetInt(15)

                With designDoc
                    .Add_SimpleText(TextDecoder.Decode("", 57437) & infoStrHeader & TextDecoder.Decode("", 60793) & infoStrHeader & TextDecoder.Decode("", 59929))
                End With
            Else
                With designDoc
                    .Add_SimpleText(TextDecoder.Decode("", 58952) & infoStrHeader & TextDecoder.Decode("", 57458) & infoStrHeader & TextDecoder.Decode("", 60124))
                End With
            End If
        End Function

    End Class
End Module
