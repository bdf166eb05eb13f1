Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Calculates the moment strength by accounting LTB due to unsupported length
        ''' </summary>
        Public Function ComputeStrongAxisAllowableStress(ByRef mySection As SteelBeamXml.SteelBeamSection, ByRef mySteelDesignSettings As SteelBeamXml.BeamCheckData, ByRef myDesignSettings As SteelCodes.SteelCode, ByRef sRef As String) As Object
            ' myRes starts at the Double default of 0. It is returned as 0, with sRef left as the
            ' caller passed it, for section types not tested below and on any path where no branch
            ' assigns it.
            Dim myRes As Double
            If mySection.Type = BinaryResources.GetInt(1) Or mySection.Type = BinaryResources.GetInt(2) Or mySection.IsCustom Or mySection.Type = BinaryResources.GetInt(21) Then
                ' Aw is bf·tf. It feeds both the second limit in lambdap1 and the final strength
                ' term below.
                Dim Aw As Double = mySection.bf * mySection.tf
                ' lambdap1 is the smaller of two length limits divided by GetDouble(95). It is
                ' compared directly with Lb, so both must be in the same units.
                Dim lambdap1 As Double = Math.Min(BinaryResources.GetDouble(941) * mySection.bf / Math.Pow(mySection.Fy, BinaryResources.GetDouble(17)), BinaryResources.GetDouble(942) / (mySection.D * mySection.Fy / Aw)) / BinaryResources.GetDouble(95)
                Dim cFl As Double
                Dim lambdarf As Double
                ' The unbraced length is within lambdap1. The strength is chosen by web and flange
                ' compactness and by whether Fy exceeds GetDouble(317). Each inline If yields 0 or
                ' 1, which is compared with GetInt(1).
                If mySteelDesignSettings.Lb <= lambdap1 Then
                    If mySection.WebIsCompact = BinaryResources.GetInt(1) And mySection.FlangeIsCompact = BinaryResources.GetInt(1) Then
                        myRes = myDesignSettings.Width * mySection.Fy
                        sRef = TextDecoder.Decode("", 59262)
                    ElseIf mySection.WebIsCompact = BinaryResources.GetInt(1) And mySection.FlangeIsCompact = BinaryResources.GetInt(0) And If(mySection.Fy <= BinaryResources.GetDouble(317), 0, 1) = BinaryResources.GetInt(1) Then
                        myRes = mySection.Fy * (BinaryResources.GetDouble(943) - BinaryResources.GetDouble(679) * mySection.bf * Math.Pow(mySection.Fy, BinaryResources.GetDouble(17)) / (BinaryResources.GetDouble(11) * mySection.tf))
                        sRef = TextDecoder.Decode("", 59690)
                    ElseIf mySection.IsCustom And If(mySection.Fy <= BinaryResources.GetDouble(317), 0, 1) = BinaryResources.GetInt(1) And mySection.FlangeIsCompact = BinaryResources.GetInt(0) Then
                        Dim lambda As Double = mySection.T / mySection.tw
                        If lambda > BinaryResources.GetDouble(89) Then
                            cFl = BinaryResources.GetDouble(944) / Math.Pow(lambda, BinaryResources.GetDouble(161))
                        Else
                            cFl = BinaryResources.GetDouble(9)
                        End If
                        myRes = mySection.Fy * (BinaryResources.GetDouble(943) - BinaryResources.GetDouble(679) * mySection.bf * Math.Pow(mySection.Fy / cFl, BinaryResources.GetDouble(17)) / (BinaryResources.GetDouble(11) * mySection.tf))
                        sRef = TextDecoder.Decode("", 60158)
                    Else
                        myRes = BinaryResources.GetDouble(111) * mySection.Fy
                        sRef = TextDecoder.Decode("", 57946)
                    End If
                End If
                ' Beyond lambdap1, this block runs only when WebIsCompact ≥ GetInt(1). Otherwise
                ' myRes stays 0 unless the type block below overrides it.
                If mySteelDesignSettings.Lb > lambdap1 AndAlso mySection.WebIsCompact >= BinaryResources.GetInt(1) Then
                    ' Eccentricity is capped in place. mySteelDesignSettings is ByRef and its
                    ' field is written, so the capped value stays on the caller's settings after
                    ' return.
                    mySteelDesignSettings.Eccentricity = Math.Min(mySteelDesignSettings.Eccentricity, BinaryResources.GetDouble(890))
                    lambdarf = Math.Pow(BinaryResources.GetDouble(945) * mySteelDesignSettings.Eccentricity / mySection.Fy, BinaryResources.GetDouble(17))
                    Dim lambdap As Double = Math.Pow(BinaryResources.GetDouble(946) * mySteelDesignSettings.Eccentricity / mySection.Fy, BinaryResources.GetDouble(17))
                    Dim L11 As Double = mySteelDesignSettings.Lb * BinaryResources.GetDouble(95) / mySection.rT
                    ' One formula applies when L11 lies between lambdap and lambdarf, and the
                    ' inverse-square formula applies above lambdap. If neither applies, myRes
                    ' keeps its value, which is 0 on this path.
                    If If(lambdarf <= L11, 0, 1) = BinaryResources.GetInt(1) And If(L11 <= lambdap, 0, 1) = BinaryResources.GetInt(1) Then
                        myRes = (BinaryResources.GetDouble(431) - mySection.Fy * Math.Pow(L11, BinaryResources.GetDouble(11)) / (BinaryResources.GetDouble(947) * mySteelDesignSettings.Eccentricity)) * mySection.Fy
                        sRef = TextDecoder.Decode("", 57668)
                    ElseIf L11 > lambdap Then
                        myRes = BinaryResources.GetDouble(948) * mySteelDesignSettings.Eccentricity / Math.Pow(L11, BinaryResources.GetDouble(11))
                        sRef = TextDecoder.Decode("", 60049)
                    End If
                    ' lambdarf is reused to hold a second stress. The larger of the two wins, with
                    ' its own sRef, and the result is then capped at GetDouble(111)·Fy.
                    lambdarf = BinaryResources.GetDouble(949) * mySteelDesignSettings.Eccentricity / (mySteelDesignSettings.Lb * BinaryResources.GetDouble(95) * mySection.D / Aw)
                    If lambdarf > myRes Then
                        myRes = Math.Max(myRes, lambdarf)
                        sRef = TextDecoder.Decode("", 57390)
                    End If
                    myRes = Math.Min(myRes, BinaryResources.GetDouble(111) * mySection.Fy)
                End If
            End If
            ' Types GetInt(0) and GetInt(3) override anything set above, choosing by WebIsCompact
            ' alone.
            If mySection.Type = BinaryResources.GetInt(0) Or mySection.Type = BinaryResources.GetInt(3) Then
                If mySection.WebIsCompact = 0 Then
                    myRes = BinaryResources.GetDouble(199) * mySection.Fy
                    sRef = TextDecoder.Decode("", 61106)
                Else
                    myRes = BinaryResources.GetDouble(111) * mySection.Fy
                    sRef = TextDecoder.Decode("", 61307)
                End If
            End If
            ' The Double is returned boxed as Object, so callers must convert it.
            Return myRes
        End Function

        ''' <summary>
        ''' Calculates the moment strength by accounting FLB due to flange slenderness
        ''' </summary>
        Public Function ComputeWeakAxisAllowableStress(ByRef mySection As SteelBeamXml.SteelBeamSection, ByRef mySteelDesignSettings As SteelBeamXml.BeamCheckData, ByRef myDesignSettings As SteelCodes.SteelCode, ByRef sRef As String) As Object
            Dim myRes As Double
            ' Types GetInt(1), GetInt(2) and GetInt(21) choose by flange compactness and by
            ' whether Fy exceeds GetDouble(317).
            If mySection.Type = BinaryResources.GetInt(1) Or mySection.Type = BinaryResources.GetInt(2) Or mySection.Type = BinaryResources.GetInt(21) Then
                If mySection.FlangeIsCompact = BinaryResources.GetInt(1) And If(mySection.Fy <= BinaryResources.GetDouble(317), 0, 1) = BinaryResources.GetInt(1) Then
                    myRes = BinaryResources.GetDouble(234) * mySection.Fy
                    sRef = TextDecoder.Decode("", 61523)
                ElseIf mySection.FlangeIsCompact = BinaryResources.GetInt(0) And If(mySection.Fy <= BinaryResources.GetDouble(317), 0, 1) = BinaryResources.GetInt(1) Then
                    myRes = mySection.Fy * (BinaryResources.GetDouble(950) - BinaryResources.GetDouble(249) * (BinaryResources.GetDouble(17) * mySection.bf / mySection.tf) * Math.Pow(mySection.Fy, BinaryResources.GetDouble(17)))
                    sRef = TextDecoder.Decode("", 57693)
                Else
                    myRes = BinaryResources.GetDouble(111) * mySection.Fy
                    sRef = TextDecoder.Decode("", 61310)
                End If
            End If
            ' Runs after the type block, so a custom section ends with GetDouble(111)·Fy. The only
            ' exception is when its Type is GetInt(0) or GetInt(3), because the next block then
            ' overrides again.
            If mySection.IsCustom Then
                myRes = BinaryResources.GetDouble(111) * mySection.Fy
                sRef = TextDecoder.Decode("", 61310)
            End If
            If mySection.Type = BinaryResources.GetInt(0) Or mySection.Type = BinaryResources.GetInt(3) Then
                If mySection.WebIsCompact = 0 Then
                    myRes = mySection.Fy * BinaryResources.GetDouble(199)
                    sRef = TextDecoder.Decode("", 63480)
                Else
                    myRes = mySection.Fy * BinaryResources.GetDouble(111)
                    sRef = TextDecoder.Decode("", 58730)
                End If
            End If
            ' Non-custom sections of types not listed above return 0 and leave sRef unchanged.
            Return myRes
        End Function
    End Class
End Module
