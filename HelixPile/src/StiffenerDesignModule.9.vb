Partial Friend Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Works in three stages: first decide from the DesignReport.STIFFEQ entries whether
        ''' continuity plates are needed, then search for a weld size and width that pass
        ''' CheckStiffenerAISC_360_16, then grow height and thickness until the stiffener summary
        ''' passes. The result text and the final sizes go into DesignReport, and section.Stiffener
        ''' is modified in place.
        ''' </summary>
        Public Sub AutoDesignStiffenerAISC_360_16(ByRef section As SteelConnection.ConnectionInput, Vuz As Double, Myy As Double, ByRef DesignReport As SteelConnection.ConnectionResults, ByRef outsidebound As Boolean)

            Dim IsSTiffNeeded As Boolean = True
            Dim bt As Double
            Dim b1 As Double
            Dim side As Double
            Dim Req_t As Double
            Dim weldSize As Double
            Dim txt As String = ""


            ' This starts true, and only the scan below can clear it.
            DesignReport.UseStiffeners = True

            'Determine whether stiffeners are ncessary for web crippling.
            For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ
                ' The scan stops at the first equation below 21 that reports zero required
                ' stiffeners. A single such entry is enough to skip the whole plate design.
                If str.Equation < 21 AndAlso str.StiffenersRequired = 0 Then
                    IsSTiffNeeded = False
                    DesignReport.UseStiffeners = False
                    Exit For
                End If
            Next

            ' The order of branches matters. "Not needed" wins over IsRigid, and only the last
            ' branch sizes a plate.
            If IsSTiffNeeded = False Then
                txt += "-____________________________________________________________________________ "
                txt += "<br/>Stiffeners are not necessary based on equations 2.4-8 to 2.4-15. "
            ElseIf section.IsRigid = True Then
                txt += "-____________________________________________________________________________ "
                txt += "<br/>Design flange force diffusion without flange continuity. "


            Else
                'Establish B1
                Dim b1P As Double
                ' Section types other than the two listed leave b1 at zero, so the Math.Min at 47
                ' also yields zero.
                Select Case section.SectionIndex
                    Case SteelConnection.ConnectionInput.ColumnMember.InteriorColumn
                        ' When HasFlangeStiffener * PlateOffset is zero, the cosine is 1 and b1 is
                        ' simply SecondaryBeam.bf.
                        b1 = section.SecondaryBeam.bf / Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset / 90)
                    Case SteelConnection.ConnectionInput.ColumnMember.InteriorPanel
                        b1 = section.SecondaryBeam.bf / Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset / 90)
                        b1P = section.SecondaryBeam.D / Math.Cos(-1 * section.HasWebStiffener * section.PlateGap / 90)
                        b1 = Math.Max(b1, b1P)
                End Select

                b1 = Math.Min(b1, section.Beam.bf)

                'Determine maximum Flange Width
                bt = section.Beam.bf / 24 - section.Beam.tw / 1.5
                ' The starting height is Beam.bf/24 - tw/1.5. For example, bf = 12 and tw = 0.5
                ' give 0.5 - 0.333 = 0.167.
                section.Stiffener.Height = bt

                'Calculate minimum stiffener thickness from AISC 360-16 J10-8b
                Req_t = 1 * section.SecondaryBeam.tf / Math.Abs(Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset))
                ' Math.Pow(Fy, 1 / 2) is a square root, because VB's / divides in floating point.
                ' With height 0.167 and Fy = 50 this gives 0.167 * 7.071 / 95 ≈ 0.012.
                bt = section.Stiffener.Height * Math.Pow(section.Beam.Fy, 1 / 2) / 95

                ' The governing minimum is whichever of the two thickness limits is larger.
                bt = Math.Max(Req_t, bt)

                ' Thickness starts at 0.5625 and steps by 0.1875 until it reaches the minimum. A
                ' minimum of 0.8 ends at 0.9375.
                section.Stiffener.T = 9 / 16

                Do While section.Stiffener.T < bt
                    section.Stiffener.T = section.Stiffener.T + 3 / 16
                Loop


                ' side starts at zero, so it becomes the largest candidate width over the
                ' qualifying equations.
                For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ

                    If str.Equation <= 19 Then
                        If str.StiffenerForceReqT > 8 Or str.StiffenerForceReqC > 8 Then
                            ' This applies when either the tension or the compression force
                            ' exceeds 8. For example, D = 24 and tf = 0.75 give (24 - 8.25)/11 ≈
                            ' 1.43.
                            side = Math.Max(side, (section.Beam.D - 11 * section.Beam.tf) / 11)
                        End If
                        If str.Equation = 20 Then
                            side = Math.Max(side, section.Beam.D - 11 * section.Beam.tf)
                        End If
                    End If
                Next
                ' The width stays zero if no equation met the force test.
                section.Stiffener.Width = side
                DesignReport.StiffenerRes.OK = True

                'Check the Stiffener Thickness in the WebLocalStrength Eqautions of Chapter J10.

                For i = 1 To 18
                    ' Weld sizes run from 0.6875 (i = 1) to 2.8125 (i = 18) in 1/8 steps.
                    weldSize = 9 / 16 + 1 / 8 * i
                    section.Stiffener.Weld = weldSize
                    ' The loop reads StiffenerRes.OK after each check to decide whether to stop or
                    ' widen the plate.
                    CheckStiffenerAISC_360_16(section, Vuz, Myy, DesignReport, outsidebound)

                    If DesignReport.StiffenerRes.OK = True Then

                        Exit For
                    Else
                        ' Each failed check widens the plate by (D - 11tf)/15, which is 1.05 in
                        ' the D = 24, tf = 0.75 example.
                        section.Stiffener.Width = section.Stiffener.Width + (section.Beam.D - section.Beam.tf * 11) / 15
                    End If
                    ' The width never exceeds D - 11tf, which is 15.75 in that example.
                    If section.Stiffener.Width > (section.Beam.D - (section.Beam.tf * 11)) Then
                        section.Stiffener.Width = (section.Beam.D - (section.Beam.tf * 11))
                    End If

                Next
                ' If no size passed, this records the last weld tried, 2.8125.
                DesignReport.StiffStageSummary.Twelds = weldSize

                ' The height and thickness search runs only after the weld and width stage passed.
                If DesignReport.StiffenerRes.OK = True Then

                    ' The loop makes at most 22 checks and stops as soon as StiffSummary.OK is
                    ' true.
                    For i = 1 To 22
                        CheckStiffenerAISC_360_16(section, Vuz, Myy, DesignReport, outsidebound)
                        If DesignReport.StiffSummary.OK = True Then Exit For

                        ' outsidebound is read as the check call left it. When it is set, the
                        ' height jumps straight to its cap.
                        If outsidebound = False Then
                            ' Height grows by bf/96 and is then rounded to one decimal. With bf =
                            ' 12, 0.167 + 0.125 = 0.292 becomes 0.3.
                            section.Stiffener.Height = section.Stiffener.Height + (section.Beam.bf / 24) / 4
                            section.Stiffener.Height = Math.Round((section.Stiffener.Height / 1), 1) * 1

                            ' The height cap is (bf - tw)/11, which is about 1.045 for bf = 12 and
                            ' tw = 0.5.
                            If section.Stiffener.Height > (section.Beam.bf - section.Beam.tw) / 11 Then section.Stiffener.Height = (section.Beam.bf - section.Beam.tw) / 11
                        Else
                            section.Stiffener.Height = (section.Beam.bf - section.Beam.tw) / 11
                        End If

                        ' Thickness grows by 3/16 on every failed pass, whether or not the height
                        ' changed.
                        section.Stiffener.T = section.Stiffener.T + 3 / 16
                    Next
                    section.Stiffener.Height = Math.Round(section.Stiffener.Height, 2)
                End If
                ' The stage summary keeps the final thickness and height even when the checks did
                ' not pass.
                DesignReport.StiffStageSummary.Tstiff = section.Stiffener.T
                DesignReport.StiffStageSummary.Hstiff = section.Stiffener.Height

                If DesignReport.StiffenerRes.OK = True Then
                    txt += "<br/>Use Continuity Plate w/ 1/4 in. Fillet Welds (T=" & section.Stiffener.Weld & ") "
                Else
                    ' Forcing the summary to OK here means the dimensions below are printed with
                    ' the "Use Continuity Plate" wording.
                    DesignReport.StiffSummary.OK = True
                    txt += "<br/>Use Continuity Plate w/ 1/4 in. Fillet Welds (T=" & section.Stiffener.Weld & ") <b><font color='#FF0000'>(Check Stiffener)</font></b>"
                End If

                If DesignReport.StiffSummary.OK = True Then
                    txt += "<br/>Use Continuity Plate w/ Width of " & section.Stiffener.Width & " in. and a Height of " & Math.Round((section.Stiffener.Height), 3) & " (T=" & section.Stiffener.T & ") "


                Else
                    txt += "<br/>Increase Size Check Continuity Plate Width of " & section.Stiffener.Width & " in. and a Height of " & Math.Round(section.Stiffener.Height, 3) & " (T=" & section.Stiffener.T & ") "
                    If DesignReport.StiffenerRes.OK = False Then
                        txt += "<br/><b><font color='#FF0000'>Check Stiffener Weld </font></b>"
                    End If
                End If
            End If
            ' Every branch has written some text, so a report line is always added.
            DesignReport.TextWarnings.Add(txt)

            'After a successful iteration for a stiffener that satisfies the equation requirements, size the diagonal stiffener based on the compression force requirement
            For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ
                ' The diagonal stiffener is sized with the compression force of the first
                ' equation-21 entry only. This runs in every branch, including when no continuity
                ' plate is needed.
                If str.Equation = 21 Then
                    AutoDesignDiagStiffenerLRFD(section, str.StiffenerForceReqC, DesignReport)

                    Exit Sub
                End If
            Next

        End Sub
        'Design and check reinforcing plate welds
        Public Sub LRFDSTiffenerDesign(ByRef section As SteelConnection.ConnectionInput, Vuz As Double, Myy As Double, ByRef DesignReport As SteelConnection.ConnectionResults)
            ' ProfileIndex selects the action. ModeNone returns without any report text, and
            ' values not listed do nothing.
            Select Case section.ProfileIndex
                Case ModeNone

                    Exit Sub
                Case ModeOne
                    DesignReport.TextWarnings.Add("<br>User Selected to Autmatically Design Stiffener And Verify whether the Stiffener Satisfies the LRFD Code.")
                    ' The auto-design routine sets UseStiffeners itself and can clear it when no
                    ' stiffener is needed.
                    DesignReport.UseStiffeners = True
                    AutoDesignStiffenerLRFD(section, Vuz, Myy, DesignReport)
                Case ModeTwo
                    DesignReport.TextWarnings.Add("<br>User Selected to that a pre-defined Stiffener Satisfies the LRFD Code.")
                    'Check that the stiffener satisfies the dimensional requirements and limit states.
                    CheckStiffenerLRFD(section, Vuz, Myy, DesignReport)
            End Select
        End Sub

        ''' <summary>
        ''' This follows the same staged search as the AISC 360-16 routine but calls
        ''' CheckStiffenerLRFD. It differs in how it sets the starting height, takes no outsidebound
        ''' input, and does not fill StiffStageSummary.
        ''' </summary>
        Public Sub AutoDesignStiffenerLRFD(ByRef section As SteelConnection.ConnectionInput, Vuz As Double, Myy As Double, ByRef DesignReport As SteelConnection.ConnectionResults)

            Dim IsSTiffNeeded As Boolean = True
            Dim bt As Double
            Dim b1 As Double
            Dim side As Double
            Dim Req_t As Double
            Dim weldSize As Double

            Dim txt As String = ""
            DesignReport.UseStiffeners = True

            'Determine whether stiffeners are ncessary for web crippling or local web yield.
            For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ
                ' As in the AISC routine, one entry below 21 with zero required stiffeners
                ' disables the plate design.
                If str.Equation < 21 AndAlso str.StiffenersRequired = 0 Then
                    IsSTiffNeeded = False
                    DesignReport.UseStiffeners = False
                    Exit For
                End If
            Next

            If IsSTiffNeeded = False Then
                txt += "-____________________________________________________________________________ "
                txt += "<br/>Stiffeners are not necessary based on equations 5.7-1 and 5.7-2. "
            ElseIf section.IsRigid = True Then
                txt += "-____________________________________________________________________________ "
                txt += "<br/>Design flange force diffusion without flange continuity. "

            Else

                'Establish B1
                Dim b1P As Double
                ' Unlisted section types leave b1 at zero.
                Select Case section.SectionIndex
                    Case SteelConnection.ConnectionInput.ColumnMember.InteriorColumn
                        b1 = section.SecondaryBeam.bf / Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset / 90)
                    Case SteelConnection.ConnectionInput.ColumnMember.InteriorPanel
                        b1 = section.SecondaryBeam.bf / Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset / 90)
                        b1P = section.SecondaryBeam.D / Math.Cos(-1 * section.HasWebStiffener * section.PlateGap / 90)
                        b1 = Math.Max(b1, b1P)
                End Select

                ' b1 is limited to the beam flange width. It then sets the starting height below
                ' as b1/43 - tw/1.5.
                b1 = Math.Min(b1, section.Beam.bf)

                'Determine maximum Flange Width
                bt = b1 / 43 - section.Beam.tw / 1.5
                ' If b1 is zero, this height is negative, so the slenderness limit at 218 is also
                ' negative and Req_t governs.
                section.Stiffener.Height = bt

                'Calculate minimum stiffener thickness from AISC 360-16 J10-8b
                Req_t = 1 * section.SecondaryBeam.tf / Math.Cos(-1 * section.HasFlangeStiffener * section.PlateOffset)
                ' The Req_t just computed divides by the cosine without Math.Abs. If the cosine is
                ' negative, Req_t is negative and the Math.Max below picks bt.
                bt = section.Stiffener.Height * Math.Pow(section.Beam.Fy, 1 / 2) / 95

                bt = Math.Max(Req_t, bt)

                section.Stiffener.T = 9 / 16

                ' This is the same 0.5625 start and 0.1875 steps as the AISC routine.
                Do While section.Stiffener.T < bt
                    section.Stiffener.T = section.Stiffener.T + 3 / 16
                Loop


                For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ
                    If str.Equation <= 19 Then
                        If str.StiffenerForceReqT > 8 Or str.StiffenerForceReqC > 8 Then
                            ' Candidate width is (D - 11tf)/11 whenever either force exceeds 8.
                            side = Math.Max(side, (section.Beam.D - 11 * section.Beam.tf) / 11)
                        End If
                        If str.Equation = 20 Then
                            side = Math.Max(side, section.Beam.D - 11 * section.Beam.tf)
                        End If
                    End If
                Next
                section.Stiffener.Width = side
                DesignReport.StiffenerRes.OK = True

                'Check the Stiffener Thickness 

                For i = 1 To 18
                    ' Weld sizes run from 0.6875 to 2.8125 in 1/8 steps. Each failure widens the
                    ' plate, up to D - 11tf.
                    weldSize = 9 / 16 + 1 / 8 * i
                    section.Stiffener.Weld = weldSize
                    CheckStiffenerLRFD(section, Vuz, Myy, DesignReport)

                    If DesignReport.StiffenerRes.OK = True Then
                        Exit For
                    Else
                        section.Stiffener.Width = section.Stiffener.Width + (section.Beam.D - section.Beam.tf * 11) / 15
                    End If
                    If section.Stiffener.Width > (section.Beam.D - (section.Beam.tf * 11)) Then
                        section.Stiffener.Width = (section.Beam.D - (section.Beam.tf * 11))
                    End If

                Next

                If DesignReport.StiffenerRes.OK = True Then

                    ' There is no outsidebound jump here: the height always grows by bf/96, is
                    ' rounded to one decimal, and is capped at (bf - tw)/11.
                    For i = 1 To 22
                        CheckStiffenerLRFD(section, Vuz, Myy, DesignReport)
                        If DesignReport.StiffSummary.OK = True Then Exit For

                        section.Stiffener.Height = section.Stiffener.Height + (section.Beam.bf / 24) / 4
                        section.Stiffener.Height = Math.Round((section.Stiffener.Height / 1), 1) * 1

                        If section.Stiffener.Height > (section.Beam.bf - section.Beam.tw) / 11 Then section.Stiffener.Height = (section.Beam.bf - section.Beam.tw) / 11

                        section.Stiffener.T = section.Stiffener.T + 3 / 16
                    Next
                    ' The final height is rounded to three decimals, whereas the AISC routine
                    ' rounds to two.
                    section.Stiffener.Height = Math.Round(section.Stiffener.Height, 3)
                End If

                If DesignReport.StiffenerRes.OK = True Then
                    txt += "<br/>Use Continuity Plate w/ 1/4 in. Fillet Welds (T=" & section.Stiffener.Weld & ") "
                Else
                    ' Setting the summary to OK after a weld failure makes the text below use the
                    ' "Use Continuity Plate" wording.
                    DesignReport.StiffSummary.OK = True
                    txt += "<br/>Use Continuity Plate w/ 1/4 in. Fillet Welds (T=" & section.Stiffener.Weld & ") <b><font color='#FF0000'>(Check Stiffener)</font></b>"
                End If

                If DesignReport.StiffSummary.OK = True Then
                    txt += "<br/>Use Continuity Plate w/ Width of " & section.Stiffener.Width & " in. and a Height of " & Math.Round((section.Stiffener.Height), 3) & " (T=" & section.Stiffener.T & ") "


                Else
                    txt += "<br/>Increase Size Check Continuity Plate Width of " & section.Stiffener.Width & " in. and a Height of " & Math.Round(section.Stiffener.Height, 3) & " (T=" & section.Stiffener.T & ") "
                    If DesignReport.StiffenerRes.OK = False Then
                        txt += "<br/><b><font color='#FF0000'>Check Stiffener Weld </font></b>"
                    End If
                End If
            End If
            DesignReport.TextWarnings.Add(txt)

            'After a successful iteration for a stiffener that satisfies the equation requirements, size the diagonal stiffener based on the compression force requirement
            For Each str As SteelConnection.StiffenerEquation In DesignReport.STIFFEQ
                If str.Equation = 21 Then
                    ' Only the first equation-21 entry's compression force sizes the diagonal
                    ' stiffener, and the routine then returns.
                    AutoDesignDiagStiffenerLRFD(section, str.StiffenerForceReqC, DesignReport)
                    Exit Sub
                End If
            Next

        End Sub


    End Class
End Module
