Imports System.Math
Imports GMap.NET.WindowsForms.Markers

Partial Module SoilSpringSetup


    ''' <summary>
    ''' Computes a toe safety factor as a ratio of two moment magnitudes taken about the node at the
    ''' active wall bottom. It then scans nodes down from BOR.RES.bb(iEL) to find where the per-node
    ''' ratio first reaches a stored threshold, writes the per-node moments into BOR and returns the
    ''' found depth in HSW_1. The signed node values in j are split into positive and negative
    ''' parts, and grav decides which part is paired with the active pressures and which with the
    ''' resisting pressures.
    ''' </summary>
    Function FS_Toe_MULTI_GROSSMETHOD(
                                             ByVal iEL As Integer,
                                            ByRef BOR As WallAnalysis.WallSolver,
                                            ByRef WALLBOR As StageListHelpers.StageSettings,
                                            ByVal grav As Integer, ByVal seis As Integer,
                                            ByRef j As Double(),
                                           ByVal css As Double,
                                           ByRef HSW_1 As Double,
                                           ByRef TS As Double,
                                           ByRef TSGAMMA As Double,
                                           ByRef DSTR As Boolean,
                                           ByRef MTot As Double,
                                           ByRef MRES As Double,
                                           ByRef MtaS As Double,
                                           ByRef TextAreaStr As String,
                                                     ByRef linePrefix As String,
                                           ByRef extremepressuresON As Boolean,
                                           ByRef report As FormulaFormatting.FractionBuilder,
                                           ByRef STRPRESON_3 As Boolean,
                                           ByRef bgresult As WallAnalysis.RetainingWall,
                                           ByRef rounding As ProjectInfoHelper.ProjectInfo2,
                                           Optional ByVal q As Double = 0) As Double

        Dim n As Integer, si As Integer, EL_TOE As Double

        Dim KAE As Double, PAE As Double, SlS As Double
        ' si first sizes the six node arrays as 0..NodeCount and is then reused as the toe node
        ' index, so the loops up to si stay inside those arrays only while that index is at most
        ' NodeCount.
        si = BOR.NodeCount()
        Dim WS_activ(si) As Double
        Dim PWA(si) As Double
        Dim WS_actiR(si) As Double
        Dim PWAR(si) As Double
        Dim WsR(si) As Double
        Dim Ws(si) As Double
        si = WallDesign.Find_iAtEL(BOR, WALLBOR.WallBottomActive)
        Dim FSTOE As Double

        If extremepressuresON Then
            report.Add_SimpleText("")
        End If
        Dim MactualOT_NonExtreme As Double

        Dim MactualOT_Extreme As Double
        'STRESS FINDING
        Dim psid_sl As Double
        Dim psid_po As Double
        ' For grav = -1 the positive part of j goes with the active pressures as the overturning
        ' moment, and the negative part goes with the resisting pressures. Otherwise both the
        ' pairing and the sign flag given to Mbot_about_iTOE are swapped, and Place_SidePresRES
        ' always receives the opposite sign to grav.
        If grav = -1 Then
            Place_SidePres(iEL, BOR, WS_activ, PWA, css, grav, grav, TS, TSGAMMA, DSTR, STRPRESON_3)
            Place_SidePresRES(iEL, BOR, WS_actiR, PWAR, css, 1, grav, TS, TSGAMMA, DSTR, STRPRESON_3)
            ' The split keeps each sign in one array, so j(n) = -3 gives WsR(n) = 0 and Ws(n) =
            ' -3, while j(n) = 2 gives WsR(n) = 2 and Ws(n) = 0.
            For n = 0 To si
                WsR(n) = Max(j(n), 0)
                Ws(n) = Min(j(n), 0)
            Next
            MactualOT_NonExtreme = Mbot_about_iTOE(seis, si, BOR, WsR, WS_activ, PWA, 0, -1, bgresult)
            ' Abs turns both moments into magnitudes, so the ratios below stay positive whatever
            ' sign Mbot_about_iTOE returns.
            MactualOT_NonExtreme = Abs(MactualOT_NonExtreme)
            MactualOT_Extreme = Mbot_about_iTOE(seis, si, BOR, Ws, WS_actiR, PWAR, 0, 1, bgresult)
            MactualOT_Extreme = Abs(MactualOT_Extreme)
        Else
            Place_SidePres(iEL, BOR, WS_activ, PWA, css, grav, grav, TS, TSGAMMA, DSTR, STRPRESON_3)
            Place_SidePresRES(iEL, BOR, WS_actiR, PWAR, css, -1, grav, TS, TSGAMMA, DSTR, STRPRESON_3)
            For n = 0 To si
                WsR(n) = Max(j(n), 0)
                Ws(n) = Min(j(n), 0)
            Next
            MactualOT_NonExtreme = Mbot_about_iTOE(seis, si, BOR, Ws, WS_activ, PWA, 0, 1, bgresult)
            MactualOT_NonExtreme = Abs(MactualOT_NonExtreme)
            MactualOT_Extreme = Mbot_about_iTOE(seis, si, BOR, WsR, WS_actiR, PWAR, 0, -1, bgresult)
            MactualOT_Extreme = Abs(MactualOT_Extreme)
        End If

        ' An exception thrown before FSTOE is assigned leaves it at 0, and then the node scan
        ' below is skipped.
        Try

            ' Both totals go back to the caller by reference. FSTOE below divides the resisting
            ' moment without q by MTot, so Mot = 40, MtaS = 10 and Mres = 75 give MTot = 50 and
            ' FSTOE = 1.5.
            MTot = MactualOT_NonExtreme + MtaS
            MRES = MactualOT_Extreme + Abs(q)
            ' Each text entry starts with linePrefix and ends with a closing paragraph tag, and it
            ' is appended whatever extremepressuresON is.
            TextAreaStr = TextAreaStr + linePrefix + "Check Relative Stress Area:"

            TextAreaStr = TextAreaStr & linePrefix & "                                                    //Using Extreme water                                                                      #@r@@c#   " & Math.Round(BOR.RES.EL(seis), 3) &
            rounding.Panel & "</P>"
            TextAreaStr = TextAreaStr & linePrefix & "                                                    //Using Non - Extreme water                                                                      #@r@@c#   " & Math.Round(BOR.RES.EL(si), 3) &
             rounding.Panel & "</P>"

            TextAreaStr = TextAreaStr & linePrefix & "    Mot = " & Math.Round(MactualOT_NonExtreme, 3) & rounding.Packaging & "</P>"
            TextAreaStr = TextAreaStr & linePrefix & "    Mres = " & Math.Round(MactualOT_Extreme, 3) & rounding.Packaging & "</P>"

            ' The formatted report gets entries only when extremepressuresON is set.
            If extremepressuresON Then
                report.Add_SimpleText("" & Math.Round(BOR.RES.EL(seis), 3) & rounding.Panel)
                report.Add_SimpleEqual("Mot = Mres + Mta", "=", Math.Round(BOR.RES.EL(si), 3), rounding.Panel)
                report.Add_SimpleEqual("", "", Math.Round(MactualOT_NonExtreme, rounding.Flags), rounding.Packaging & "//Overturning moment")
                report.Add_SimpleEqual("", "", Math.Round(MactualOT_Extreme, rounding.Flags), rounding.Packaging & "//Resisting moment")
                report.Add_SimpleEqual("", "", Math.Round(MtaS, rounding.Flags), rounding.Packaging & "")
                report.Add_TwoParameterAdd("", "", "", "", "", "", Math.Round(MTot, rounding.Flags), rounding.Packaging & "")
            End If

            ' When the overturning moment is zero, both branches set FSTOE to the same stored
            ' constant and differ only in the messages they write.
            If MactualOT_NonExtreme <> 0 Then
                FSTOE = Abs(MactualOT_Extreme / MTot)
                TextAreaStr = TextAreaStr & linePrefix & "    FSTOE=Mr/Mot = " & Math.Round(FSTOE, 3) & "</P>"

                If extremepressuresON Then
                    report.Add_TwoParameterFraction("FS=Mres/Mot = ", "Mres", " / ", "Mot", " = ", "Mres", Math.Round(FSTOE, 3), "")
                End If
            Else
                If MactualOT_NonExtreme = 0 And MactualOT_Extreme <> 0 Then
                    FSTOE = BinaryResources.GetDouble(86)
                    TextAreaStr = TextAreaStr + linePrefix + "Mot = 0, Mres =0, SLIDING CAN NOT HAPPEN. STRONGLY BEDROCK!"
                    report.Add_SimpleEqual("Overturning moment, Mot =", "0.00", "", "Resisting moment, Mres = 0.00")
                Else
                    FSTOE = BinaryResources.GetDouble(86)
                    TextAreaStr = TextAreaStr + linePrefix + "Mot = 0, Mres-0 & poo, No sliding. is GOOD!"
                    report.Add_SimpleEqual("Overturning moment, Mot =", "0.00", "", "Stabilitazing moment, Mres = High value")
                End If
            End If
        Catch ex As Exception

        End Try

        ' The scan runs only when the toe check produced a positive factor, and NodeForceBf(iEL)
        ' records the toe node index first.
        If FSTOE > 0 Then
            BOR.NodeForceBf(iEL) = si
            ' At each node n the two moments are recomputed about n with the same grav-based
            ' pairing as above. KAE is their ratio, extreme over non-extreme, or the stored
            ' constant when the non-extreme moment is zero.
            For n = BOR.RES.bb(iEL) To si
                If grav = -1 Then
                    MactualOT_NonExtreme = Mbot_about_iTOE(seis, n, BOR, WsR, WS_activ, PWA, 0, -1, bgresult)
                    MactualOT_NonExtreme = Abs(MactualOT_NonExtreme)
                    MactualOT_Extreme = Mbot_about_iTOE(seis, n, BOR, Ws, WS_actiR, PWAR, 0, 1, bgresult)
                    MactualOT_Extreme = Abs(MactualOT_Extreme)
                Else
                    MactualOT_NonExtreme = Mbot_about_iTOE(seis, n, BOR, Ws, WS_activ, PWA, 0, 1, bgresult)
                    MactualOT_NonExtreme = Abs(MactualOT_NonExtreme)
                    MactualOT_Extreme = Mbot_about_iTOE(seis, n, BOR, WsR, WS_actiR, PWAR, 0, -1, bgresult)
                    MactualOT_Extreme = Abs(MactualOT_Extreme)
                End If


                Try
                    If MactualOT_NonExtreme <> 0 Then
                        KAE = MactualOT_Extreme / MactualOT_NonExtreme

                    Else
                        If MactualOT_NonExtreme = 0 And MactualOT_Extreme <> 0 Then
                            KAE = BinaryResources.GetDouble(86)
                        Else
                            KAE = BinaryResources.GetDouble(86)
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' Both magnitudes are stored for stage column iEL before the threshold test, so
                ' every node up to and including the first hit is filled.
                BOR.StressBd(n, iEL) = MactualOT_Extreme
                BOR.StressBe(n, iEL) = MactualOT_NonExtreme
                ' The first node whose ratio reaches the threshold ends the scan, and HSW_1
                ' becomes its depth below node bb(iEL). When a previous node's moments were kept,
                ' the previous ratio SlS, its depth psid_po, the current KAE and HSW_1 are given
                ' to Find_VALinBetweenX, and the result replaces HSW_1.
                If KAE >= BinaryResources.GetDouble(9) Then
                    HSW_1 = BOR.RES.EL(BOR.RES.bb(iEL)) - BOR.RES.EL(n)
                    If psid_sl <> 0 And n > 0 Then
                        psid_po = BOR.RES.EL(BOR.RES.bb(iEL)) - BOR.RES.EL(n - 1)
                        SlS = PAE / psid_sl

                        EL_TOE = GeometryHelpers.Find_VALinBetweenX(BinaryResources.GetDouble(9), SlS, psid_po, KAE, HSW_1)
                        HSW_1 = EL_TOE

                    End If


                    TextAreaStr = TextAreaStr & linePrefix & "                                                                       #@r@@c#   " & Math.Round(BOR.RES.EL(n), 3) & rounding.Panel & "</P>"
                    TextAreaStr = TextAreaStr & linePrefix & "May=" & Math.Round(MactualOT_Extreme, 3) & rounding.Packaging & "Mao=" & Math.Round(MactualOT_NonExtreme, 3) & rounding.Packaging & "</P>"
                    If extremepressuresON Then
                        report.Add_SimpleEqual("El Br= ", "", Math.Round(BOR.RES.EL(n), 3), rounding.Panel & "")
                        report.Add_SimpleEqual("", "", Math.Round(MactualOT_NonExtreme, rounding.Flags), rounding.Packaging & "//Overturning moment")
                        report.Add_SimpleEqual("", "", Math.Round(MactualOT_Extreme, rounding.Flags), rounding.Packaging & "//Resisting moment")
                        report.Add_SimpleEqual("Msd= ", "Restored working stress:", Math.Round(HSW_1, 3), rounding.Panel & "")
                    End If
                    ' The value returned is the toe-level factor, not the per-node ratio that
                    ' stopped the scan.
                    Return FSTOE
                Else
                    ' Below the threshold, this node's moments are kept so the next node can form
                    ' PAE / psid_sl as the previous ratio.
                    PAE = MactualOT_Extreme
                    psid_sl = MactualOT_NonExtreme
                End If
            Next
            ' If no node reaches the threshold, HSW_1 is set to another stored constant and FSTOE
            ' is returned unchanged.
            HSW_1 = BinaryResources.GetDouble(3)
            If extremepressuresON Then
                report.Add_SimpleText("Assumed from ops manual: ")
            End If
        End If

        Return FSTOE

    End Function


End Module
