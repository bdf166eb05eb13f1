Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner
        ''' <summary>
        ''' Runs a similar search against Check4TensionBasePlateBoltsASD, reading
        ''' sflags.PlateMaterial flags after each call. It steps NoofBoltRows, then p, then sizes
        ''' the throat from ds, then widens p while AnchorsOK fails. It stores the results on sflags
        ''' and ends with a final check.
        ''' </summary>
        Public Sub AutoDesign4TensionBasePlateBoltslRFD(ByRef sflags As SteelConnection.ConnectionInput, FixationType As Integer, d As Double, t As Double, b1 As Double, s0 As Double, s1 As Double, b2 As Double, x1 As Double, hef As Double, dh As Double, ds As Double, DV4secondaryMoments As Double, ak As Double, bk As Double, alpha As Double, z As Double, StirrupArea As Double, VtensionAllBolts As Double, ByRef ByRefcd2 As SteelConnection.ConnectionResults)
            Dim Textcache As String = ""
            Dim Textcache2 As String = ""
            Dim Textcache4 As String = ""

            Dim FixationType3 As String = ""
            ' Any FixationType outside 1 to 4 leaves the label empty, so the messages print
            ' without a fixation name.
            Select Case FixationType
                Case 1
                    FixationType3 = "single fixation"
                Case 2
                    FixationType3 = "double fixation"
                Case 3
                    FixationType3 = "triple fixation"
                Case 4
                    FixationType3 = "stirrup fixation"
            End Select

            Dim NoofBoltRows As Double
            Dim p As Double
            Dim TweldsMin As Double

            p = BinaryResources.GetDouble(17)
            Dim e As Integer
            ' There are seven candidates, for e = 0 through 6, each a fixed start plus e times a
            ' fixed step.
            For e = 0 To 6
                NoofBoltRows = BinaryResources.GetDouble(234) + e * BinaryResources.GetDouble(467)
                Check4TensionBasePlateBoltsASD(sflags, NoofBoltRows, FixationType, d, t, b1, s0, p, s1, dh, x1, hef, dh, ds, DV4secondaryMoments, ak, bk, alpha, z, StirrupArea, ByRefcd2)
                If sflags.PlateMaterial.OK Then
                    ' Textcache2 is overwritten on every pass, so only the last candidate's
                    ' message is kept.
                    Textcache2 = "Add one " & FixationType3 & " side for symmetry " & NoofBoltRows & TextDecoder.Decode("", 59438)
                    Textcache2 += Chr(10)
                    ' Assigning e ends the loop only if the value is past 6; NoofBoltRows keeps
                    ' the candidate just checked.
                    e = BinaryResources.GetInt(18)
                Else
                    Textcache2 = TextDecoder.Decode("", 61983) & FixationType3 & " side for symmetry " & NoofBoltRows & TextDecoder.Decode("", 59438)
                    Textcache2 += Chr(10)
                End If
            Next
            ' NoofBoltRows stays at its final value here, and p is a base plus e times a step.
            For e = 0 To BinaryResources.GetInt(19)
                p = BinaryResources.GetDouble(17) + BinaryResources.GetDouble(1) * e
                Check4TensionBasePlateBoltsASD(sflags, NoofBoltRows, FixationType, d, t, b1, s0, p, s1, dh, x1, hef, dh, ds, DV4secondaryMoments, ak, bk, alpha, z, StirrupArea, ByRefcd2)
                If sflags.PlateMaterial.OK Then
                    Textcache4 = "Free washer d =" & p & " ok!"
                    Textcache4 += Chr(10)
                    e = BinaryResources.GetInt(20)
                Else
                    Textcache4 = "Design failed! Free washer d =" & p & " ok!"
                    Textcache4 += Chr(10)
                End If
            Next

            ' This minimum is driven by ds and uses WeldStrengthStrut.Fexx, not the WeldStrength
            ' used by the eight-bolt routine.
            TweldsMin = BinaryResources.GetDouble(247) * sflags.SecondaryBeam.Fy * ds / (BinaryResources.GetDouble(11) * ByRefcd2.WeldStrengthStrut.Fexx)
            TweldsMin /= BinaryResources.GetDouble(487)
            If sflags.ThroatThickness < TweldsMin Then
                ' Rounding to 0 digits in scaled units and dividing back puts the throat on a
                ' multiple of one over the divisor.
                sflags.ThroatThickness = Math.Round(TweldsMin * BinaryResources.GetDouble(487) + BinaryResources.GetDouble(17), 0) / BinaryResources.GetDouble(487)
                ' The weld note is appended to FixationType3, which is why it appears at the end
                ' of Textcache.
                FixationType3 = FixationType3 & TextDecoder.Decode("", 60540) & Math.Round(TweldsMin, 4) & TextDecoder.Decode("", 59197) & sflags.ThroatThickness & " ok!"
                FixationType3 += Chr(10)
            End If
            ByRefcd2.TweldsMin = Math.Max(ByRefcd2.TweldsMin, TweldsMin)

            Dim FinalWarning As String = ""
            If Not sflags.PlateMaterial.AnchorsOK Then
                ' p grows from its current value, continuing past the second search.
                For e = 0 To BinaryResources.GetInt(19) ' Increase total width of outer counter plate by +1 validate if accepted
                    p += BinaryResources.GetDouble(1)
                    Check4TensionBasePlateBoltsASD(sflags, NoofBoltRows, FixationType, d, t, b1, s0, p, s1, dh, x1, hef, dh, ds, DV4secondaryMoments, ak, bk, alpha, z, StirrupArea, ByRefcd2)
                    If sflags.PlateMaterial.AnchorsOK Then
                        FinalWarning = ""
                        e = BinaryResources.GetInt(20)
                    Else
                        ' FinalWarning is cleared on a passing check, so it stays set only if the
                        ' last pass made failed.
                        FinalWarning = "Attention, Unity check failed<br>"
                    End If
                Next
            End If

            sflags.PlateMaterial.T = p ' final width in y direction
            ' The chosen row count is stored in the BoltDiameter field.
            sflags.PlateMaterial.BoltDiameter = NoofBoltRows

            Textcache = Textcache & Textcache2 & Textcache4 & FixationType3 & FinalWarning
            ByRefcd2.TextWarnings.Add(Textcache)

            ' A last check with the stored p and NoofBoltRows leaves ByRefcd2 describing them;
            ' Nbear is hef plus p.
            Check4TensionBasePlateBoltsASD(sflags, NoofBoltRows, FixationType, d, t, b1, s0, p, s1, dh, x1, hef, dh, ds, DV4secondaryMoments, ak, bk, alpha, z, StirrupArea, ByRefcd2)
            ByRefcd2.Nbear = hef + p

        End Sub
    End Class
End Module
