Partial Module SeismicCalculations


    Partial Public Class EquilibriumSolver


        ''' <summary>
        ''' Fills QArray and R0Array with a pressure that varies linearly with elevation from node i
        ''' down to EndNd, sized from the force B over the height P. It appends the formula text to
        ''' S and, when AddSummary is set, to BearingSummaryReport. P and S are ByRef, so the caller
        ''' sees the recomputed height and the extended text. CALC_EQ_FX_FromAutoSearch passes its
        ''' top node as i, its bottom node as EndNd and its water-table node as LimitNd.
        ''' </summary>
        Public Shared Sub EQ_DistributeTrapezoid(ByRef W As StageSettings, ByRef Solver As WallSolver, ByRef i As Integer, ByRef P As Double, ByRef B As Double, ByRef EndNd As Integer, ByRef LimitNd As Integer, ByRef S As String, ByRef BC As String, ByRef QArray As Double(), ByRef R0Array As Double(), ByRef UserUnit As ProjectInfoHelper.ProjectInfo2, ByRef AddSummary As Boolean, ByRef BearingSummaryReport As FractionBuilder)
            Dim n As Integer, j As Integer
            Dim Q As Double, Qi As Double
            ' There are two modes: a default shape built from Q and the rate Qi, and a user
            ' trapezoid scaled by EQ_TrapTopPercent. In each mode, EQ_Hexc decides whether the
            ' height P runs to the node at NodeCount() or to EndNd.
            If Not W.EQ_UseCustomTrapezoid Then
                If Not W.EQ_Hexc Then
                    'increase toward left
                    j = i
                    ' In this branch P spans from node i to the node at NodeCount(), not to EndNd,
                    ' although the fill loop below still stops at EndNd.
                    P = Solver.RES.EL(i) - Solver.RES.EL(Solver.NodeCount())
                    ' Q is B spread over P, and Qi is Q spread over P again, giving a change per
                    ' unit of elevation. For B = 100 and P = 10, Q is GetDouble(11) × 10 and Qi is
                    ' GetDouble(111) × Q / 10.
                    Q = BinaryResources.GetDouble(11) * B / P
                    Qi = BinaryResources.GetDouble(111) * Q / P
                    ' The value printed is GetDouble(155) × Q, the same factor the loop uses, so
                    ' the text matches the array value at the top node. B and P are rounded to
                    ' GetInt(2) decimals.
                    S += BC & TextDecoder.Decode("", 63358) & Math.Round(B, BinaryResources.GetInt(2)) & " / " & Math.Round(P, BinaryResources.GetInt(2)) & ") = " & Math.Round(BinaryResources.GetDouble(155) * Q, BinaryResources.GetInt(2)) & UserUnit.Grade & vbCrLf
                    S += BC & TextDecoder.Decode("", 57788) & Math.Round(B, BinaryResources.GetInt(2)) & " / " & Math.Round(P, BinaryResources.GetInt(2)) & ") = " & Math.Round(BinaryResources.GetDouble(155) * Qi, BinaryResources.GetInt(2)) & UserUnit.Grade & vbCrLf
                    If AddSummary Then
                        BearingSummaryReport.Add_SimpleText(vbCrLf)
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 57998), " ", " x ", " ", Math.Round(BinaryResources.GetDouble(155) * Q, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 60516))
                        ' The second summary fraction computes GetDouble(22) × B / P directly
                        ' instead of printing Qi.
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 60558), " ", " x ", " ", Math.Round(BinaryResources.GetDouble(22) * B / P, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 58042))
                    End If
                    ' The value at each node starts at GetDouble(155) × Q at node i and drops by
                    ' Qi for each unit of elevation below node i. For example, with EL(i) = 10 and
                    ' EL(n) = 7, the value is GetDouble(155) × Q − 3 × Qi. Both arrays receive the
                    ' same values, and the code treats EL(i) − EL(n) as a depth, so elevations
                    ' must fall as the index grows.
                    For n = i To EndNd
                        QArray(n) = BinaryResources.GetDouble(155) * Q - Qi * (Solver.RES.EL(i) - Solver.RES.EL(n))
                        R0Array(n) = BinaryResources.GetDouble(155) * Q - Qi * (Solver.RES.EL(i) - Solver.RES.EL(n))
                    Next
                    ' After the loop, the two arrays differ only here: QArray is reset at the top
                    ' node and R0Array at the last node.
                    QArray(i) = BinaryResources.GetDouble(8)
                    R0Array(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                Else
                    'increase toward rigth
                    j = i
                    ' Here the height ends at EndNd, so the shape fits exactly over the filled
                    ' nodes.
                    P = Solver.RES.EL(j) - Solver.RES.EL(EndNd)
                    Q = BinaryResources.GetDouble(11) * B / P
                    Qi = BinaryResources.GetDouble(111) * Q / P
                    S += BC & TextDecoder.Decode("", 63358) & Math.Round(B, BinaryResources.GetInt(2)) & " / " & Math.Round(P, BinaryResources.GetInt(2)) & ") = " & Math.Round(BinaryResources.GetDouble(155) * Q, BinaryResources.GetInt(2)) & UserUnit.Grade & vbCrLf
                    S += BC & TextDecoder.Decode("", 61674) & Math.Round(B, BinaryResources.GetInt(2)) & " / " & Math.Round(P, BinaryResources.GetInt(2)) & ") = " & Math.Round(BinaryResources.GetDouble(22) * B / P, BinaryResources.GetInt(2)) & UserUnit.Grade & vbCrLf
                    S += BC & TextDecoder.Decode("", 63611)
                    If AddSummary Then
                        BearingSummaryReport.Add_SimpleText(vbCrLf)
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 57998), " ", " x ", TextDecoder.Decode("", 59198), Math.Round(BinaryResources.GetDouble(155) * Q, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 60516))
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 60558), " ", " x ", TextDecoder.Decode("", 59198), Math.Round(BinaryResources.GetDouble(22) * B / P, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 58042))
                    End If
                    For n = j To EndNd
                        QArray(n) = BinaryResources.GetDouble(155) * Q - Qi * (Solver.RES.EL(j) - Solver.RES.EL(n))
                        R0Array(n) = BinaryResources.GetDouble(155) * Q - Qi * (Solver.RES.EL(j) - Solver.RES.EL(n))
                    Next
                    QArray(j) = BinaryResources.GetDouble(8)
                    ' When the water-table node LimitNd lies above EndNd, the pressure is cut off
                    ' at LimitNd. R0Array at LimitNd, every node from LimitNd + GetInt(0) through
                    ' EndNd, and the last node are all reset.
                    If LimitNd < EndNd Then
                        R0Array(LimitNd) = BinaryResources.GetDouble(8)
                        For n = LimitNd + BinaryResources.GetInt(0) To EndNd
                            QArray(n) = BinaryResources.GetDouble(8)
                            R0Array(n) = BinaryResources.GetDouble(8)
                        Next
                        QArray(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                        R0Array(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                    End If
                End If
            Else
                ' The custom mode first records the top percentage, rounded to GetInt(3) decimals.
                S += BC & TextDecoder.Decode("", 61315) & Math.Round(W.EQ_TrapTopPercent, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59420)
                Dim EQ_TrapTopPercent As Double = W.EQ_TrapTopPercent
                If Not W.EQ_Hexc Then
                    'increase toward left
                    j = i
                    P = Solver.RES.EL(i) - Solver.RES.EL(Solver.NodeCount())
                    ' Q is the full B / P value scaled by EQ_TrapTopPercent / GetDouble(88). Qi
                    ' keeps GetDouble(8) unless the percentage is below GetDouble(88); in that
                    ' case Qi is the rest of the full value, floored at GetDouble(8) by Math.Max.
                    Q = BinaryResources.GetDouble(11) * B * (EQ_TrapTopPercent / BinaryResources.GetDouble(88)) / P
                    Qi = BinaryResources.GetDouble(8)
                    If EQ_TrapTopPercent < BinaryResources.GetDouble(88) Then
                        Qi = Math.Max(((B * BinaryResources.GetDouble(11) / P) - Q), BinaryResources.GetDouble(8))
                    End If
                    If AddSummary Then
                        BearingSummaryReport.Add_SimpleText(TextDecoder.Decode("", 59886))
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", "x " & Math.Round(EQ_TrapTopPercent, BinaryResources.GetInt(2)) & "%", " ", TextDecoder.Decode("", 62838), " ", Math.Round(Q, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 60516))
                        BearingSummaryReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 62473), "(", TextDecoder.Decode("", 61181), TextDecoder.Decode("", 61966), " ", " x ", " ", Math.Round(Qi, BinaryResources.GetInt(2)), UserUnit.Grade)
                    End If
                    For n = i To EndNd
                        ' This interpolates between Q at node i and Qi at a depth of P, with no
                        ' GetDouble(155) factor. For example, with Q = 6, Qi = 2 and P = 4, a node
                        ' one unit below node i gets 6 − 4 × 1 / 4 = 5.
                        QArray(n) = Q - (Q - Qi) * (Solver.RES.EL(i) - Solver.RES.EL(n)) / P
                        R0Array(n) = Q - (Q - Qi) * (Solver.RES.EL(i) - Solver.RES.EL(n)) / P
                    Next
                    QArray(i) = BinaryResources.GetDouble(8)
                    R0Array(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                Else
                    'increase toward rigth
                    j = i
                    P = Solver.RES.EL(j) - Solver.RES.EL(EndNd)
                    Q = BinaryResources.GetDouble(11) * B * (EQ_TrapTopPercent / BinaryResources.GetDouble(88)) / P
                    Qi = BinaryResources.GetDouble(8)
                    If EQ_TrapTopPercent < BinaryResources.GetDouble(88) Then
                        Qi = Math.Max(((B * BinaryResources.GetDouble(11) / P) - Q), BinaryResources.GetDouble(8))
                    End If
                    S += BC & TextDecoder.Decode("", 63611)
                    If AddSummary Then
                        BearingSummaryReport.Add_SimpleText(TextDecoder.Decode("", 59886))
                        BearingSummaryReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 62660), "(", "x " & Math.Round(EQ_TrapTopPercent, BinaryResources.GetInt(2)) & "%", " ", TextDecoder.Decode("", 62838), TextDecoder.Decode("", 59198), Math.Round(Q, BinaryResources.GetInt(2)), UserUnit.Grade & TextDecoder.Decode("", 60516))
                        BearingSummaryReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62660), "(", TextDecoder.Decode("", 62473), "(", TextDecoder.Decode("", 61181), TextDecoder.Decode("", 61966), " ", " x ", TextDecoder.Decode("", 59198), Math.Round(Qi, BinaryResources.GetInt(2)), UserUnit.Grade)
                    End If
                    For n = j To EndNd
                        ' EL(i) and EL(j) are the same here, because j was set to i.
                        QArray(n) = Q - (Q - Qi) * (Solver.RES.EL(i) - Solver.RES.EL(n)) / P
                        R0Array(n) = Q - (Q - Qi) * (Solver.RES.EL(i) - Solver.RES.EL(n)) / P
                    Next
                    QArray(j) = BinaryResources.GetDouble(8)
                    If LimitNd < EndNd Then
                        R0Array(LimitNd) = BinaryResources.GetDouble(8)
                        For n = LimitNd + BinaryResources.GetInt(0) To EndNd
                            QArray(n) = BinaryResources.GetDouble(8)
                            R0Array(n) = BinaryResources.GetDouble(8)
                        Next
                        QArray(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                        R0Array(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                    End If
                End If
            End If
            ' In every branch, the nodes after EndNd through NodeCount() are reset. Both arrays
            ' must therefore have at least NodeCount() + 1 entries.
            If EndNd < Solver.NodeCount() Then
                For n = EndNd + BinaryResources.GetInt(0) To Solver.NodeCount()
                    QArray(n) = BinaryResources.GetDouble(8)
                    R0Array(n) = BinaryResources.GetDouble(8)
                Next
            End If
        End Sub


    End Class

End Module
