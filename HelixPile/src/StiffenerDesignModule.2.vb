' Sizes and checks the welds of a stiffened strut connection and writes the outcome into a
' ConnectionResults object. WeldCheck calls WeldStrength, picks an allowable stress by CheckMode,
' then by BoltCount does one of three things: it grows the throat until StressInWelds passes,
' checks the given throat once, or only sets the skew flag. It then stores the stress ratio, pass
' flag, warning lines and a minimum throat. DetermineStrutWeldSizes projects weld lengths through
' the web and flange skew angles, compares them with the room on the flange and stiffener, and
' switches weld segments off through SetUseWelds, warning when an enabled one is dropped. The two
' routines share state only through the ConnectionInput flags and dimensions and the
' ConnectionResults fields they read and write, and in WeldCheck each StressInWelds call follows a
' DetermineWeldProperties call.
Partial Friend Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Leaves myB with WeldsStress, WeldsStressMax, WeldsStressRatio, WeldsOK and two message
        ''' lines. It also edits myWeldProperty's throat, comment, skew and use-weld flags, and the
        ''' caller sees those edits.
        ''' </summary>
        Private Sub WeldCheck(ByRef myWeldProperty As SteelConnection.ConnectionInput, ByRef myB As SteelConnection.ConnectionResults, ByRef myLoad As BeamLoadFunctions.BeamLoad)
            Dim allowableStress As Double
            Dim weldStress As Double
            Dim savedDepth As Double
            Dim weldIndex As Integer
            Dim weldsFailed As Boolean

            ' WeldStrength runs ahead of the Select below, which reads the allowable values from
            ' myB.WeldStrength and myB.WeldStrengthStrut.
            WeldStrength(myWeldProperty, myB)

            ' CheckMode is shifted by a resource offset to pick the branch, and if the result
            ' matches none of the four cases allowableStress keeps its default of zero. Cases 1
            ' and 3 compute the same value from the strut stress, and case 2 further divides it by
            ' a second resource factor.
            Select Case CheckMode - BinaryResources.GetInt(0)
                Case 0
                    allowableStress = myB.WeldStrength.DesignStress
                Case 1
                    allowableStress = myB.WeldStrengthStrut.StrutStress * BinaryResources.GetDouble(743)
                Case 2
                    allowableStress = myB.WeldStrengthStrut.StrutStress * BinaryResources.GetDouble(743) / BinaryResources.GetDouble(83)
                Case 3
                    allowableStress = myB.WeldStrengthStrut.StrutStress * BinaryResources.GetDouble(743)
            End Select

            ' BoltCount, shifted by the same offset, picks the strategy: case 0 searches for a
            ' throat, case 1 checks the given throat once, and case 2 only sets the skew flag and
            ' leaves weldStress at zero.
            Select Case BoltCount - BinaryResources.GetInt(0)
                Case 0
                    myWeldProperty.IsSkewed = BinaryResources.GetInt(0) <> 0
                    myB.TextWarnings.Add(TextDecoder.Decode("", 59951))
                    myWeldProperty.ThroatThickness = BinaryResources.GetDouble(3064)
                    ' Stepwise search: the throat grows by a fixed resource increment from a
                    ' resource start value until the stress passes or the throat passes the upper
                    ' limit; Twelds tracks the last size tried.
                    Do
                        DetermineWeldProperties(myWeldProperty, myWeldProperty.ThroatThickness, myB)
                        weldStress = CDbl(StressInWelds(myWeldProperty.ThroatThickness, myB, myLoad, myWeldProperty))
                        myB.Twelds = myWeldProperty.ThroatThickness
                        If weldStress <= allowableStress Then
                            myWeldProperty.Comment = TextDecoder.Decode("", 58781)
                            ' Exit Select leaves the whole BoltCount Select, so a passing throat
                            ' skips the flange-thickness fallback below.
                            Exit Select
                        End If
                        myWeldProperty.ThroatThickness = myWeldProperty.ThroatThickness + BinaryResources.GetDouble(490)
                    Loop While myWeldProperty.ThroatThickness <= BinaryResources.GetDouble(234)

                    ' Reached only when no throat in the range passed: every use-weld flag in the
                    ' index range is set to one resource Boolean, then two indices get another,
                    ' before full flange-thickness welds are tried.
                    weldIndex = BinaryResources.GetInt(0)
                    Do
                        myWeldProperty.SetUseWelds(weldIndex, BinaryResources.GetInt(1) <> 0)
                        weldIndex += BinaryResources.GetInt(0)
                    Loop While weldIndex <= BinaryResources.GetInt(23)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(18), BinaryResources.GetInt(0) <> 0)

                    ' The secondary beam depth is reduced by a multiple of tf for this one
                    ' evaluation and put back right after, so later steps and the caller see the
                    ' original depth.
                    savedDepth = myWeldProperty.SecondaryBeam.D
                    myWeldProperty.SecondaryBeam.D = myWeldProperty.SecondaryBeam.D - BinaryResources.GetDouble(11) * myWeldProperty.SecondaryBeam.tf
                    myWeldProperty.ThroatThickness = myWeldProperty.SecondaryBeam.tf
                    myWeldProperty.Comment = TextDecoder.Decode("", 63432)
                    DetermineWeldProperties(myWeldProperty, myWeldProperty.ThroatThickness, myB)
                    weldStress = CDbl(StressInWelds(myWeldProperty.ThroatThickness, myB, myLoad, myWeldProperty))
                    myWeldProperty.SecondaryBeam.D = savedDepth
                    ' In CheckMode cases 1 and 3 this undoes the factor applied when the allowable
                    ' was chosen, so the fallback is checked against the bare strut stress; in
                    ' case 2 only the division by the second factor remains.
                    allowableStress /= BinaryResources.GetDouble(743)
                    If weldStress <= allowableStress Then
                        myWeldProperty.Comment = TextDecoder.Decode("", 63432)
                        myWeldProperty.SecondaryBeam.D = savedDepth
                    Else
                        ' Adds the extra weld along the stiffener, projected by the web skew.
                        ' CInt(True) is -1 in Visual Basic, but cosine is even, so the sign does
                        ' not matter; without a web stiffener the angle is zero and the cosine is
                        ' 1.
                        myB.Ixwelds = myB.Ixwelds + BinaryResources.GetDouble(304) * myWeldProperty.SecondaryBeam.tw * myWeldProperty.SecondaryBeam.T ^ BinaryResources.GetDouble(43) / Math.Cos(BinaryResources.GetDouble(10) * myWeldProperty.PlateGap * CInt(myWeldProperty.HasWebStiffener) / BinaryResources.GetDouble(90))
                        ' The section modulus uses savedDepth, the restored full depth.
                        myB.Sxwelds = myB.Ixwelds / savedDepth
                        myWeldProperty.SetUseWelds(BinaryResources.GetInt(21), BinaryResources.GetInt(0) <> 0)
                        ' The added length is the projected length scaled by tw/tf; the stress
                        ' below is then recomputed with tf as the throat.
                        myB.WeldsLength = myB.WeldsLength + myWeldProperty.SecondaryBeam.T / Math.Cos(BinaryResources.GetDouble(10) * myWeldProperty.PlateGap * CInt(myWeldProperty.HasWebStiffener) / BinaryResources.GetDouble(90)) * myWeldProperty.SecondaryBeam.tw / myWeldProperty.SecondaryBeam.tf
                        weldStress = CDbl(StressInWelds(myWeldProperty.SecondaryBeam.tf, myB, myLoad, myWeldProperty))
                    End If
                Case 1
                    myWeldProperty.IsSkewed = BinaryResources.GetInt(0) <> 0
                    myB.TextWarnings.Add(TextDecoder.Decode("", 61348))
                    myWeldProperty.Comment = TextDecoder.Decode("", 59276)
                    DetermineWeldProperties(myWeldProperty, myWeldProperty.ThroatThickness, myB)
                    weldStress = CDbl(StressInWelds(myWeldProperty.ThroatThickness, myB, myLoad, myWeldProperty))
                    myB.Twelds = myWeldProperty.ThroatThickness
                    ' Only this branch can set weldsFailed; a case 0 search that never passes
                    ' still reports through the first branch below.
                    If weldStress > allowableStress Then
                        weldsFailed = True
                    End If
                Case 2
                    myWeldProperty.IsSkewed = BinaryResources.GetInt(1) <> 0
            End Select

            ' Both branches store the same ratio and the same size line and differ only in the
            ' WeldsOK value and the wording of the ratio line. Example: stress 90 and allowable
            ' 120 give a ratio of 0.75 before rounding.
            If Not weldsFailed Then
                myB.WeldsStressRatio = Math.Round(weldStress / allowableStress, BinaryResources.GetInt(2))
                myB.WeldsOK = BinaryResources.GetInt(0) <> 0
                myB.TextWarnings.Add(myWeldProperty.Comment & TextDecoder.Decode("", 58854) & myWeldProperty.ThroatThickness & TextDecoder.Decode("", 61512))
                myB.TextWarnings.Add(TextDecoder.Decode("", 59106) & myB.WeldsStressRatio)
            Else
                myB.WeldsStressRatio = Math.Round(weldStress / allowableStress, BinaryResources.GetInt(2))
                myB.WeldsOK = BinaryResources.GetInt(1) <> 0
                myB.TextWarnings.Add(myWeldProperty.Comment & TextDecoder.Decode("", 58854) & myWeldProperty.ThroatThickness & TextDecoder.Decode("", 61512))
                myB.TextWarnings.Add(TextDecoder.Decode("", 58181) & myB.WeldsStressRatio)
            End If

            ' Stress and allowable are rounded to the same resource digit count as the ratio.
            myB.WeldsStress = Math.Round(weldStress, BinaryResources.GetInt(2))
            myB.WeldsStressMax = Math.Round(allowableStress, BinaryResources.GetInt(2))
            ' The guard keeps WeldsStressMax out of the denominator unless it exceeds the resource
            ' threshold. Example: throat 8, stress 60 and max 120 give 8 × 60 / 120 = 4, and
            ' TweldsMin keeps the larger of 4 and its previous value.
            If myB.WeldsStressMax > BinaryResources.GetDouble(8) Then
                myB.TweldsMin = Math.Max(myB.TweldsMin, myWeldProperty.ThroatThickness * Math.Abs(myB.WeldsStress) / myB.WeldsStressMax)
            End If
        End Sub

        ''' <summary>
        ''' Fits the strut weld segments to the available space using two arrays indexed by weld
        ''' position. T holds lengths set from the beam depth, and Lw holds lengths set from web
        ''' thickness and flange width; positions not assigned stay zero.
        ''' </summary>
        Private Sub DetermineStrutWeldSizes(ByRef myWeldProperty As SteelConnection.ConnectionInput, ByRef myB As SteelConnection.ConnectionResults)
            Dim SizeInFlange As Double
            Dim SizeInStiffener As Double
            Dim WebWeld As Double
            Dim FlangeWeld As Double
            Dim T(BinaryResources.GetInt(20) - 1) As Double
            Dim Lw(BinaryResources.GetInt(20) - 1) As Double
            Dim i As Integer
            ' The skew angle is nonzero only when the matching stiffener flag is set, giving a
            ' cosine of 1 otherwise. CInt(True) being -1 flips only the angle's sign, which the
            ' cosine ignores.
            Dim calpha = Math.Cos(CInt(myWeldProperty.HasWebStiffener) * myWeldProperty.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim crotbeta = Math.Cos(CInt(myWeldProperty.HasFlangeStiffener) * myWeldProperty.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            ' Both listed cases project the flange width and T through the skew cosines. The
            ' second also caps them by the LweldWeb and LweldFlange already in myB, which this
            ' method rewrites at its end, so a repeat call caps against the previous result. Any
            ' other index leaves both at zero.
            Select Case myWeldProperty.DefaultWeldIndex
                Case BinaryResources.GetInt(0)
                    WebWeld = myWeldProperty.SecondaryBeam.bf / crotbeta
                    FlangeWeld = myWeldProperty.SecondaryBeam.T / calpha
                Case BinaryResources.GetInt(3)
                    WebWeld = myWeldProperty.SecondaryBeam.bf / crotbeta
                    FlangeWeld = myWeldProperty.SecondaryBeam.T / calpha
                    WebWeld = Math.Min(WebWeld, myB.LweldWeb)
                    FlangeWeld = Math.Min(FlangeWeld, myB.LweldFlange)
            End Select

            ' Rigid connections take the room from the plate dimensions divided by a resource
            ' factor, with W and B swapped between the two cases. Otherwise one side comes from
            ' the projected secondary beam dimension plus an allowance and the other from the main
            ' beam flange width. Other index values leave both at zero, so any positive length
            ' below exceeds them.
            Select Case myWeldProperty.SectionIndex
                Case BinaryResources.GetInt(0)
                    If myWeldProperty.IsRigid Then
                        SizeInFlange = myWeldProperty.PlateMaterial.W / BinaryResources.GetDouble(11)
                        SizeInStiffener = myWeldProperty.PlateMaterial.B / BinaryResources.GetDouble(11)
                    Else
                        SizeInFlange = myWeldProperty.SecondaryBeam.D / calpha + BinaryResources.GetDouble(85)
                        SizeInStiffener = myWeldProperty.Beam.bf / BinaryResources.GetDouble(11)
                    End If
                Case BinaryResources.GetInt(3)
                    If myWeldProperty.IsRigid Then
                        SizeInFlange = myWeldProperty.PlateMaterial.B / BinaryResources.GetDouble(11)
                        SizeInStiffener = myWeldProperty.PlateMaterial.W / BinaryResources.GetDouble(11)
                    Else
                        SizeInStiffener = myWeldProperty.SecondaryBeam.bf / crotbeta + BinaryResources.GetDouble(85)
                        SizeInFlange = myWeldProperty.Beam.bf / BinaryResources.GetDouble(11)
                    End If
            End Select

            ' T(2) and its copies come from the depth less one flange, and T(17) and its copies
            ' from the full depth, each divided by the resource factor and the web skew cosine.
            T(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            T(BinaryResources.GetInt(3)) = FlangeWeld / BinaryResources.GetDouble(11)
            T(BinaryResources.GetInt(2)) = (myWeldProperty.SecondaryBeam.D - myWeldProperty.SecondaryBeam.tf) / (BinaryResources.GetDouble(11) * calpha)
            T(BinaryResources.GetInt(15)) = T(BinaryResources.GetInt(2))
            T(BinaryResources.GetInt(16)) = T(BinaryResources.GetInt(2))
            T(BinaryResources.GetInt(17)) = myWeldProperty.SecondaryBeam.D / (BinaryResources.GetDouble(11) * calpha)
            T(BinaryResources.GetInt(18)) = T(BinaryResources.GetInt(17))
            T(BinaryResources.GetInt(19)) = T(BinaryResources.GetInt(17))

            ' Lw entries come from the web thickness, WebWeld and the flange width, each divided
            ' by the factor and the flange skew cosine.
            Lw(BinaryResources.GetInt(0)) = myWeldProperty.SecondaryBeam.tw / (BinaryResources.GetDouble(11) * crotbeta)
            Lw(BinaryResources.GetInt(3)) = Lw(BinaryResources.GetInt(0))
            Lw(BinaryResources.GetInt(2)) = Lw(BinaryResources.GetInt(0))
            Lw(BinaryResources.GetInt(15)) = WebWeld / (BinaryResources.GetDouble(11) * crotbeta)
            Lw(BinaryResources.GetInt(16)) = myWeldProperty.SecondaryBeam.bf / (BinaryResources.GetDouble(11) * crotbeta)
            Lw(BinaryResources.GetInt(17)) = Lw(BinaryResources.GetInt(16))
            Lw(BinaryResources.GetInt(18)) = Lw(BinaryResources.GetInt(15))
            Lw(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(8)

            ' A web weld that does not fit the stiffener resets every flag in the index range and
            ' adds one warning.
            If Lw(BinaryResources.GetInt(0)) > SizeInStiffener Then
                i = BinaryResources.GetInt(0)
                Do
                    myWeldProperty.SetUseWelds(i, BinaryResources.GetInt(1) <> 0)
                    i += BinaryResources.GetInt(0)
                Loop While i <= BinaryResources.GetInt(23)
                myB.TextWarnings.Add(TextDecoder.Decode("", 57703))
            End If

            If Lw(BinaryResources.GetInt(18)) > SizeInStiffener Then
                myB.LweldFlange = SizeInStiffener * BinaryResources.GetDouble(11)
                Lw(BinaryResources.GetInt(15)) = SizeInStiffener / BinaryResources.GetDouble(11)
            End If

            ' Each group of four flags here and in the next block is switched together, and the
            ' warning is added only when at least one flag of the group is currently True.
            If Lw(BinaryResources.GetInt(17)) > SizeInStiffener Then
                If myWeldProperty.UseWelds(BinaryResources.GetInt(3)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(17)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(19)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(23)) Then myB.TextWarnings.Add(TextDecoder.Decode("", 59214))
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(17), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(19), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(23), BinaryResources.GetInt(1) <> 0)
            End If

            If Lw(BinaryResources.GetInt(2)) > SizeInStiffener Then
                If myWeldProperty.UseWelds(BinaryResources.GetInt(2)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(16)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(20)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(22)) Then myB.TextWarnings.Add(TextDecoder.Decode("", 62971))
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(2), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(16), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(20), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(22), BinaryResources.GetInt(1) <> 0)
            End If

            ' When this length exceeds the flange room the web length is capped and ten positions
            ' are switched together; otherwise only the groups whose own lengths overflow are
            ' switched.
            If T(BinaryResources.GetInt(2)) > SizeInFlange Then
                myB.LweldWeb = BinaryResources.GetDouble(11) * SizeInFlange
                i = BinaryResources.GetInt(0)
                ' The scan skips two resource-chosen positions. On the first enabled flag it adds
                ' one warning and moves i to the upper bound, which ends the scan.
                Do
                    If i = BinaryResources.GetInt(15) Or i = BinaryResources.GetInt(22) Then
                        i += BinaryResources.GetInt(0)
                    End If
                    If myWeldProperty.UseWelds(i) Then
                        myB.TextWarnings.Add(TextDecoder.Decode("", 61775))
                        i = BinaryResources.GetInt(23)
                    End If
                    i += BinaryResources.GetInt(0)
                Loop While i <= BinaryResources.GetInt(23)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(0), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(2), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(16), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(17), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(18), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(19), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(20), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(22), BinaryResources.GetInt(1) <> 0)
                myWeldProperty.SetUseWelds(BinaryResources.GetInt(23), BinaryResources.GetInt(1) <> 0)
            Else
                ' Overflow of either the full-depth length or the depth-less-flange length
                ' switches the same four positions.
                If T(BinaryResources.GetInt(17)) > SizeInFlange Or T(BinaryResources.GetInt(16)) > SizeInFlange Then
                    If myWeldProperty.UseWelds(BinaryResources.GetInt(3)) Or CInt(myWeldProperty.UseWelds(BinaryResources.GetInt(17))) = BinaryResources.GetInt(0) Or myWeldProperty.UseWelds(BinaryResources.GetInt(19)) Or myWeldProperty.UseWelds(BinaryResources.GetInt(23)) Then
                        myB.TextWarnings.Add(TextDecoder.Decode("", 61618))
                    End If
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(16), BinaryResources.GetInt(1) <> 0)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(20), BinaryResources.GetInt(1) <> 0)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(22), BinaryResources.GetInt(1) <> 0)
                End If

                If T(BinaryResources.GetInt(18)) > SizeInFlange Then
                    ' The warning is added when either position already holds the Boolean that is
                    ' about to be written.
                    If myWeldProperty.UseWelds(BinaryResources.GetInt(18)) = (BinaryResources.GetInt(1) <> 0) Or myWeldProperty.UseWelds(BinaryResources.GetInt(0)) = (BinaryResources.GetInt(1) <> 0) Then myB.TextWarnings.Add(TextDecoder.Decode("", 60030))
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(0), BinaryResources.GetInt(1) <> 0)
                    myWeldProperty.SetUseWelds(BinaryResources.GetInt(18), BinaryResources.GetInt(1) <> 0)
                End If
            End If

            ' The final lengths come from Lw(18) and T(3) times the factor and replace any value
            ' stored by the capping branches above.
            myB.LweldFlange = Lw(BinaryResources.GetInt(18)) * BinaryResources.GetDouble(11)
            myB.LweldWeb = T(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(11)
        End Sub
    End Class
End Module
