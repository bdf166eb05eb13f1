Partial Module SoilSpringSetup

    ''' <summary>
    ''' Raises R(stage) of each clay spring (SoilType = 1) to at least two floors taken from its
    ''' soil entry in mat: MinSh itself, and MinK times a per-spring value from wl. R is never
    ''' lowered, because every change goes through Math.Max. The ih argument chooses the spring
    ''' family: -1 works on the ActiveSprings arrays and uses wl.AtRestV, 1 works on the
    ''' PassiveSprings arrays and uses wl.ResultsRa. Any other value changes nothing and only
    ''' appends a newline to msg. Each time the reported soil changes, text is appended to msg and
    ''' equation lines are added to eqg.
    ''' </summary>
    Public Sub Drive_ShMIN_Clays(ByVal stage As Integer, ByRef wl As WallAnalysis.WallSolver, ByVal ih As Integer, ByRef soil As StageListHelpers.StageSettings,
                                 ByRef esta As BoringHelpers.Boring, ByVal watit As Boolean,
                                 ByRef mat As List(Of EarthPressure.SoilLayer2), ByRef GC As SoilCodeDefaults.SoilCodeSet,
                                 ByRef msg As String, ByRef msg2 As String, ByRef eqg As FormulaFormatting.FractionBuilder, ByRef vv As ProjectInfoHelper.ProjectInfo2)

        ' elx is the threshold that every wl.RES.EL(i) is compared with. It is set once per branch
        ' from a surface point in soil and does not change inside the loop.
        Dim elx As Double
        ' nMATidx holds the soil index that was last written to msg and eqg. Starting at -1 means
        ' the first clay spring is always reported, because a valid List index is never negative.
        ' The value carries across the A, B and layer-boundary blocks and across loop iterations.
        Dim nMATidx As Integer = -1
        ' The newline is added before any test, so msg grows by one line on every call, even when
        ' no spring is clay or ih is neither -1 nor 1.
        msg &= vbNewLine

        ' With ih = -1, R is floored using wl.AtRestV and the right-hand surface; the ih = 1
        ' branch below does the same with wl.ResultsRa and the left-hand surface.
        If ih = -1 Then
            ' Uses the first point (index 0) of RightSurface, so RightSurface must hold at least
            ' one point.
            elx = soil.RightSurface(0).Y
            ' The loop runs over the bounds of ActiveSpringsA, but the same i also indexes
            ' ActiveSpringsB, wl.RES.EL and wl.AtRestV. Each of these must have at least as many
            ' entries, or the loop throws IndexOutOfRangeException.
            For i As Integer = 0 To wl.ActiveSpringsA.GetUpperBound(0)
                ' IsActive(stage) goes through CBool, so any nonzero value counts as active.
                ' Inactive A springs are skipped here, but the layer-boundary block further down
                ' does not check IsActive.
                If CBool(wl.ActiveSpringsA(i).IsActive(stage)) Then
                    ' Together with the Else below, this decides where the floor applies. When
                    ' watit is True, every active clay spring gets it, whether EL(i) is at, above
                    ' or below elx. When watit is False, only springs with EL(i) < elx get it;
                    ' springs at or above elx fall into the Else branch and fail its EL(i) < elx
                    ' test.
                    If (wl.RES.EL(i) >= elx) = True And watit Then
                        ' Only soil entries with SoilType = 1 are floored. Springs in any other
                        ' soil type keep their R unchanged and produce no report.
                        If mat(wl.ActiveSpringsA(i).SoilIndex(stage)).SoilType = 1 Then
                            ' The first floor is MinSh. For example, R = 5 with MinSh = 8 gives R
                            ' = 8.
                            wl.ActiveSpringsA(i).R(stage) = Math.Max(wl.ActiveSpringsA(i).R(stage), mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh)
                            ' The second floor is proportional to AtRestV. For example, AtRestV =
                            ' 30 and MinK = 0.4 give tk = 12.
                            Dim tk = wl.AtRestV(i, stage) * mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK
                            ' Continuing the example, Max(8, 12) gives R = 12. Because both steps
                            ' use Max, applying the floors in the other order gives the same
                            ' result, and an R already above both floors (for example 20) stays as
                            ' it is.
                            wl.ActiveSpringsA(i).R(stage) = Math.Max(wl.ActiveSpringsA(i).R(stage), tk)
                            ' The report is written only when this spring's soil index differs
                            ' from the last one reported. A run of springs in the same soil
                            ' therefore produces a single block. A soil that comes back after a
                            ' different soil is reported again.
                            If nMATidx <> wl.ActiveSpringsA(i).SoilIndex(stage) Then
                                ' Each msg line starts with msg2 and wraps its label in bold tags.
                                ' The values are rounded to three decimals only in the text; R
                                ' keeps full precision.
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                ' Each report adds five eqg items in a fixed order: a caption
                                ' giving the spring's EL and soil name, the MinSh given value, the
                                ' MinK given value, the product that forms tk, and the resulting
                                ' value.
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.ActiveSpringsA(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                ' tk is passed unrounded, while MinK and AtRestV are rounded to
                                ' three decimals. The unit vv.Grade is appended to the AtRestV
                                ' string before the value is handed over.
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.AtRestV(i, stage), 3) & vv.Grade)
                                ' After the two Max calls, R equals exactly one of its inputs, so
                                ' exact Double equality is enough here. The test is true when
                                ' MinSh or tk set the final value, and false when R was already
                                ' above both floors. For example, R = 12 = tk tests true, while an
                                ' original R of 20 tests false.
                                If wl.ActiveSpringsA(i).R(stage) = tk Or wl.ActiveSpringsA(i).R(stage) = mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsA(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsA(i).R(stage), 3), vv.Grade)
                                End If
                                ' nMATidx is updated only after the report, so later springs in
                                ' this soil are floored but not reported again.
                                nMATidx = wl.ActiveSpringsA(i).SoilIndex(stage)
                            End If

                        End If
                    Else
                        ' Springs reach this branch when watit is False or when EL(i) < elx. This
                        ' check keeps only the springs strictly below elx.
                        If wl.RES.EL(i) < elx AndAlso mat(wl.ActiveSpringsA(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.ActiveSpringsA(i).R(stage) = Math.Max(wl.ActiveSpringsA(i).R(stage), mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh)
                            Dim tk = wl.AtRestV(i, stage) * mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK
                            wl.ActiveSpringsA(i).R(stage) = Math.Max(wl.ActiveSpringsA(i).R(stage), tk)
                            ' Same floor and report as above. Here nMATidx is set before the eqg
                            ' calls, which does not change what is written.
                            If nMATidx <> wl.ActiveSpringsA(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3) & vbNewLine
                                nMATidx = wl.ActiveSpringsA(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.ActiveSpringsA(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.AtRestV(i, stage), 3) & vv.Grade)
                                If wl.ActiveSpringsA(i).R(stage) = tk Or wl.ActiveSpringsA(i).R(stage) = mat(wl.ActiveSpringsA(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsA(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsA(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    End If
                End If

                ' The B spring at the same index i is processed after the A spring and shares
                ' nMATidx with it. If both springs at the same i sit in the same clay, only the A
                ' spring is reported, but both are floored.
                If CBool(wl.ActiveSpringsB(i).IsActive(stage)) Then
                    ' The watit/elx conditions are the same as for the A spring above.
                    If (wl.RES.EL(i) >= elx) = True And watit Then
                        If mat(wl.ActiveSpringsB(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh)
                            ' Uses the same AtRestV(i, stage) as the A spring at this index. If B
                            ' sits in a soil with a different MinK, it gets a different tk.
                            Dim tk = wl.AtRestV(i, stage) * mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK
                            wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), tk)
                            ' nMATidx is still whatever the A spring or an earlier iteration left,
                            ' so a report is written here only if B's soil index differs from it.
                            If nMATidx <> wl.ActiveSpringsB(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine
                                nMATidx = wl.ActiveSpringsB(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.ActiveSpringsB(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.AtRestV(i, stage), 3) & vv.Grade)
                                If wl.ActiveSpringsB(i).R(stage) = tk Or wl.ActiveSpringsB(i).R(stage) = mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                End If
                            End If

                        End If
                    Else
                        ' As for the A spring, with watit False only B springs strictly below elx
                        ' are floored.
                        If wl.RES.EL(i) < elx AndAlso mat(wl.ActiveSpringsB(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh)
                            Dim tk = wl.AtRestV(i, stage) * mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK
                            wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), tk)
                            ' Reports the soil change for the B spring with the same five eqg
                            ' items as above.
                            If nMATidx <> wl.ActiveSpringsB(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine
                                nMATidx = wl.ActiveSpringsB(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.ActiveSpringsB(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.AtRestV(i, stage), 3) & vv.Grade)
                                If wl.ActiveSpringsB(i).R(stage) = tk Or wl.ActiveSpringsB(i).R(stage) = mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    End If
                End If
                ' When the boring has more than one layer, this block checks whether EL(i) falls
                ' exactly on one of the layer elevations from the second layer on. If so, the B
                ' spring is floored again using that layer's soil entry.
                If esta.Nlayers > 1 Then
                    ' This block is skipped only when EL(i) is strictly above elx and watit is
                    ' False. A spring with EL(i) exactly equal to elx still runs it, even with
                    ' watit False.
                    If Not (wl.RES.EL(i) > elx And watit = False) Then
                        ' j starts at 2, so layer 1 is never matched. esta.Layers must be
                        ' indexable up to Nlayers.
                        For j As Integer = 2 To esta.Nlayers
                            ' This is an exact Double comparison, so a boundary matches only when
                            ' EL(i) and the layer's EL hold identical values.
                            If wl.RES.EL(i) = esta.Layers(j).EL Then
                                ' The soil is looked up through the layer's SoilTypeIndex, not the
                                ' spring's SoilIndex(stage).
                                If mat(esta.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    ' This changes ActiveSpringsB(i) whether or not that spring is
                                    ' active at this stage. Because of Math.Max, a spring that was
                                    ' already floored above can only be raised further.
                                    wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), mat(esta.Layers(j).SoilTypeIndex).MinSh)
                                    ' tk here uses layer j's MinK with the same AtRestV(i, stage).
                                    ' For example, AtRestV = 30 and a layer MinK of 0.5 give tk =
                                    ' 15, which lifts an R of 12 to 15.
                                    Dim tk = wl.AtRestV(i, stage) * mat(esta.Layers(j).SoilTypeIndex).MinK
                                    wl.ActiveSpringsB(i).R(stage) = Math.Max(wl.ActiveSpringsB(i).R(stage), tk)
                                    ' The report is keyed on the spring's SoilIndex(stage) and
                                    ' shares nMATidx with the blocks above.
                                    If nMATidx <> wl.ActiveSpringsB(i).SoilIndex(stage) Then
                                        msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                        msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine
                                        nMATidx = wl.ActiveSpringsB(i).SoilIndex(stage)
                                        eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.ActiveSpringsB(i).SoilIndex(stage)).Name)
                                        eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                        eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                        eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.AtRestV(i, stage), 3) & vv.Grade)
                                        If wl.ActiveSpringsB(i).R(stage) = tk Or wl.ActiveSpringsB(i).R(stage) = mat(wl.ActiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                            eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                        Else
                                            eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.ActiveSpringsB(i).R(stage), 3), vv.Grade)
                                        End If

                                    End If
                                End If
                                ' The search stops at the first layer whose EL matches, whether or
                                ' not that layer is clay. Any later layers with the same EL are
                                ' not examined.
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        ElseIf ih = 1 Then
            ' Uses the last point of LeftSurface, unlike the active branch, which uses the first
            ' point of RightSurface.
            elx = soil.LeftSurface(soil.LeftSurface.GetUpperBound(0)).Y
            ' The loop runs over the bounds of PassiveSpringsA, and PassiveSpringsB, wl.RES.EL and
            ' wl.ResultsRa must be indexable by the same i.
            For i As Integer = 0 To wl.PassiveSpringsA.GetUpperBound(0)

                If CBool(wl.PassiveSpringsA(i).IsActive(stage)) Then
                    ' This uses the same watit/elx matrix as the active side, measured against the
                    ' left-surface elx.
                    If (wl.RES.EL(i) >= elx) = True And watit Then
                        If mat(wl.PassiveSpringsA(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.PassiveSpringsA(i).R(stage) = Math.Max(wl.PassiveSpringsA(i).R(stage), mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh)
                            ' For example, ResultsRa = 50 and MinK = 0.3 give tk = 15. With R = 20
                            ' and MinSh = 10, R stays at 20 after both Max calls.
                            Dim tk = wl.ResultsRa(i, stage) * mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK
                            wl.PassiveSpringsA(i).R(stage) = Math.Max(wl.PassiveSpringsA(i).R(stage), tk)
                            ' Continuing the example, the final check below tests false, because
                            ' 20 is neither tk (15) nor MinSh (10). The report shows R as it was.
                            If nMATidx <> wl.PassiveSpringsA(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                nMATidx = wl.PassiveSpringsA(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.PassiveSpringsA(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                ' The product line shows ResultsRa, rounded and with vv.Grade
                                ' appended, as the factor multiplied by MinK.
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.ResultsRa(i, stage), 3) & vv.Grade)
                                If wl.PassiveSpringsA(i).R(stage) = tk Or wl.PassiveSpringsA(i).R(stage) = mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsA(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsA(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    Else
                        ' When watit is False, only passive A springs strictly below elx are
                        ' floored.
                        If wl.RES.EL(i) < elx AndAlso mat(wl.PassiveSpringsA(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.PassiveSpringsA(i).R(stage) = Math.Max(wl.PassiveSpringsA(i).R(stage), mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh)
                            Dim tk = wl.ResultsRa(i, stage) * mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK
                            wl.PassiveSpringsA(i).R(stage) = Math.Max(wl.PassiveSpringsA(i).R(stage), tk)
                            ' Reported once per change of soil index, with nMATidx shared with the
                            ' passive B and boundary blocks.
                            If nMATidx <> wl.PassiveSpringsA(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                nMATidx = wl.PassiveSpringsA(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.PassiveSpringsA(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.ResultsRa(i, stage), 3) & vv.Grade)
                                If wl.PassiveSpringsA(i).R(stage) = tk Or wl.PassiveSpringsA(i).R(stage) = mat(wl.PassiveSpringsA(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsA(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsA(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    End If
                End If

                ' The passive B spring at index i follows its A spring and shares nMATidx with it,
                ' just as on the active side.
                If CBool(wl.PassiveSpringsB(i).IsActive(stage)) Then
                    If (wl.RES.EL(i) >= elx) = True And watit Then
                        If mat(wl.PassiveSpringsB(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh)
                            ' Uses the same ResultsRa(i, stage) as the A spring, multiplied by the
                            ' MinK of B's own soil.
                            Dim tk = wl.ResultsRa(i, stage) * mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK
                            wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), tk)

                            ' A report is written only if B's soil index differs from the last one
                            ' reported.
                            If nMATidx <> wl.PassiveSpringsB(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                nMATidx = wl.PassiveSpringsB(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.PassiveSpringsB(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.ResultsRa(i, stage), 3) & vv.Grade)
                                If wl.PassiveSpringsB(i).R(stage) = tk Or wl.PassiveSpringsB(i).R(stage) = mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    Else
                        ' When watit is False, only passive B springs strictly below elx are
                        ' floored.
                        If wl.RES.EL(i) < elx AndAlso mat(wl.PassiveSpringsB(i).SoilIndex(stage)).SoilType = 1 Then
                            wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh)
                            Dim tk = wl.ResultsRa(i, stage) * mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK
                            wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), tk)
                            ' Same five-item eqg report as the other blocks.
                            If nMATidx <> wl.PassiveSpringsB(i).SoilIndex(stage) Then
                                msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                nMATidx = wl.PassiveSpringsB(i).SoilIndex(stage)
                                eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.PassiveSpringsB(i).SoilIndex(stage)).Name)
                                eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.ResultsRa(i, stage), 3) & vv.Grade)
                                If wl.PassiveSpringsB(i).R(stage) = tk Or wl.PassiveSpringsB(i).R(stage) = mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                Else
                                    eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                End If

                            End If
                        End If
                    End If
                End If

                ' This is the layer-boundary pass for the passive side. It floors
                ' PassiveSpringsB(i) using the soil of the first layer from j = 2 whose EL equals
                ' EL(i) exactly.
                If esta.Nlayers > 1 Then
                    ' As on the active side, this is skipped only when EL(i) is strictly above elx
                    ' and watit is False.
                    If Not (wl.RES.EL(i) > elx And watit = False) Then
                        For j As Integer = 2 To esta.Nlayers
                            ' This is an exact Double match against each layer's EL, from the
                            ' second layer through Nlayers.
                            If wl.RES.EL(i) = esta.Layers(j).EL Then
                                If mat(esta.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    ' This raises the passive B spring whether or not it is active
                                    ' at this stage, and never lowers it.
                                    wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), mat(esta.Layers(j).SoilTypeIndex).MinSh)
                                    ' tk combines layer j's MinK with ResultsRa(i, stage).
                                    Dim tk = wl.ResultsRa(i, stage) * mat(esta.Layers(j).SoilTypeIndex).MinK
                                    wl.PassiveSpringsB(i).R(stage) = Math.Max(wl.PassiveSpringsB(i).R(stage), tk)
                                    ' The report is keyed on the spring's own SoilIndex(stage) and
                                    ' shared nMATidx.
                                    If nMATidx <> wl.PassiveSpringsB(i).SoilIndex(stage) Then
                                        msg &= msg2 & "<b>MIN(ShMIN=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3) & vv.Grade & vbNewLine
                                        msg &= msg2 & "<b>K=</b>" & Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3) & vbNewLine

                                        nMATidx = wl.PassiveSpringsB(i).SoilIndex(stage)
                                        eqg.Add_SimpleText("ShMin at El. " & Math.Round(wl.RES.EL(i), 3) & vv.Panel & " in " & mat(wl.PassiveSpringsB(i).SoilIndex(stage)).Name)
                                        eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh, 3), vv.Grade)
                                        eqg.Add_SimpleEqual("K", "min", Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), vv.perM)
                                        eqg.Add_TwoParameterMultiply(GREEK_Sigma & "wp" & GeometryHelpers.ConfigTextFour, "Kv", "h", "Kv", GeometryHelpers.ConfigTextFour,
                                     "²" & vv.perM, tk, vv.Grade, Math.Round(mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinK, 3), Math.Round(wl.ResultsRa(i, stage), 3) & vv.Grade)
                                        If wl.PassiveSpringsB(i).R(stage) = tk Or wl.PassiveSpringsB(i).R(stage) = mat(wl.PassiveSpringsB(i).SoilIndex(stage)).MinSh Then
                                            eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                        Else
                                            eqg.Add_SimpleEqual(GREEK_Sigma & "h" & GeometryHelpers.ConfigTextFour, vvmax, Math.Round(wl.PassiveSpringsB(i).R(stage), 3), vv.Grade)
                                        End If

                                    End If
                                End If

                                ' The search stops at the first matching layer, whether it is clay
                                ' or not.
                                Exit For
                            End If
                        Next
                    End If
                End If

            Next

        End If

    End Sub
End Module
