Imports System.Math

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Ratio is sign × Lw_on_f × SW.Spacing ÷ Mtop_on_f ÷ cos(SW.Angle in degrees). For example,
    ''' sign 1, Lw_on_f 10, Spacing 2, Mtop_on_f 4 and Angle 60 give 10 × 2 / 4 / 0.5 = 10. Ratio
    ''' may be written to Table and scaled by Fa_node_on_f, then stored into SW.FxST(e) or
    ''' SW.FxEND(e) according to which end of the support lies on wall tt. All the arithmetic is
    ''' Double, so an Mtop_on_f of 0 or an Angle of 90 gives an infinite or huge value rather than
    ''' an exception.
    ''' </summary>
    Public Sub Place_SupportReaction_BASE(ByVal e As Integer, ByRef SW As SoilReinforcement.Support, Mtop_on_f As Double, Lw_on_f As Double, ByVal t As Integer, ByVal tt As Integer, ByRef report_is_generated As Boolean, ByRef Table As FormulaFormatting.FractionBuilder, ByVal Fa_node_on_f As Double, ByRef So As ProjectInfoHelper.ProjectInfo2)
        Dim Ratio As Double, Ord_sign As Integer = 0
        ' The sign depends only on SW.Type. Fix, Fix_bot and the numbered types 8, 9 and 10 give
        ' +1. Hinge, Hinge_top, Hinge_bot, Fix_top_Fy_Fx and type 7 give -1 whatever the angle.
        ' Fix_top_Fy_Fx_Fz gives +1 only for Position -1, 0 or 1. Any other type or position
        ' leaves Ord_sign at 0, so Ratio becomes 0.
        Select Case SW.Type
            Case supp_Type.Fix, 8, 9, 10 '0
                Ord_sign = 1
            Case supp_Type.Hinge
                Ord_sign = -1
            Case supp_Type.Hinge_top, 7
                Ord_sign = -1
            Case supp_Type.Hinge_bot :  Ord_sign = -1
                Select Case SW.Angle
                    Case 0
                        Ord_sign = -1
                    Case 180
                        Ord_sign = -1
                    Case 270
                        Ord_sign = -1
                End Select
            Case supp_Type.Fix_bot '4
                Ord_sign = 1
            Case supp_Type.Fix_top_Fy_Fx  : Ord_sign = -1
            Case supp_Type.Fix_top_Fy_Fx_Fz
                Select Case SW.Position
                    Case -1
                        Ord_sign = 1
                    Case 0 : Ord_sign = 1
                    Case 1 : Ord_sign = 1
                End Select
        End Select

        ' This test runs after the Select, so it overrides the +1 chosen there: a Fix support
        ' whose end wall index is above its start wall index gets -1.
        If SW.Type = supp_Type.Fix Then
            If SW.WallIndexEnd > SW.WallIndex Then Ord_sign *= -1
        End If
        ' Dividing by the cosine gives the force along an inclined support. At Angle 0 the divisor
        ' is 1; at 60 it is 0.5, so Ratio doubles.
        Ratio = Ord_sign * Lw_on_f * SW.Spacing / Mtop_on_f / Cos(SW.Angle * PI / 180)
        ' The report block only writes to Table and leaves Ratio unchanged. Values are rounded to
        ' So.Style digits, and the last row shows Ratio per unit of SW.Spacing.
        If report_is_generated Then
            With Table

                .Add_FractionTwoByTwo(" ", " M=Wi.d2/" & Round(SW.Elevation, 2) & " ", " Fx = " & _
                                      " M.S/d1 ", " Lw= ", "", _
                                  " ", " A of Main Support= ", "",
                                  " ", " Pier width(din)= ", "",
                                  "Fx=Wi.d2 . S/" & GeometryHelpers.ConfigTextSeven & " ", "", "",
                                 Round(Ratio, So.Style), So.Material
                                    )

                .Add_SimpleEqual(" ", " A of Main Support= ", Round(SW.Spacing, 2), So.Panel)
                .Add_SimpleEqual(" ", " Pier width(din)= ", Round(Mtop_on_f, 2), So.Panel)
                .Add_SimpleEqual(" Fx = " & " M.S/d1 ", " Lw= ", Round(Lw_on_f, So.Style), So.Material)
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", Round(SW.Angle, 2), "")
                .Add_SimpleEqual(" ", " M=Wi.d2/" & Round(SW.Elevation, 2) & " ", Round(Ratio / SW.Spacing, So.Style), So.Material & "/ " & So.Panel)
            End With
        End If
        ' Scaling happens only for a factor that is positive and not 1; a factor of 0 or below
        ' leaves Ratio as computed. For example, Ratio 10 with Fa_node_on_f 1.2 becomes 12, and
        ' the row added to Table shows 12 divided by SW.Spacing.
        If Fa_node_on_f <> 1 And Fa_node_on_f > 0 Then
            Ratio = Ratio * Fa_node_on_f
            With Table

                .Add_TwoParameterMultiply(" ", " M=Wi.d2/" & Round(SW.Elevation, 2) & " ", " Fx = " & " M.S/d1 ", " Pthernal",
                                  Round(Fa_node_on_f, 2), "", Round(Ratio / SW.Spacing, So.Style), So.Material & "/ " & So.Panel
                                  )
            End With
        End If
        ' Where the value is stored depends on which end of the support lies on wall tt. When both
        ' WallIndex and WallIndexEnd equal tt, FxST(e) and FxEND(e) both receive the same Ratio.
        If SW.WallIndex = tt Then
            SW.FxST(e) = Ratio
        End If
        If SW.WallIndexEnd = tt Then
            SW.FxEND(e) = Ratio
        End If
        ' A start index of -1 marks no start wall, so FxST(e) is forced to 0 even if it was set
        ' above.
        If SW.WallIndex = -1 Then
            SW.FxST(e) = 0
        End If
        ' This runs after the zeroing above. A support with both indices at -1 therefore gets
        ' AxialForces(e) = 0, while one with only a start wall on tt gets that end's Ratio.
        If SW.WallIndexEnd = -1 Then
            SW.AxialForces(e) = SW.FxST(e)
            SW.FxEND(e) = 0
        End If
    End Sub
    ''' <summary>
    ''' For every stage from 0 to Story_number inclusive and every support, this turns the per-end
    ''' values FxST and FxEND into AxialForces. An inactive support gets all three stage values
    ''' cleared. An active support with a start wall takes its start value and adds Pthermal for
    ''' Fix_top_Fy_Fx. When the end wall index is not below the start index, the end value is then
    ''' merged in by the comparisons below.
    ''' </summary>
    Public Sub Place_SupportReactions_FINAL(ByRef ListSw As List(Of SoilReinforcement.Support), ByVal Story_number As Integer)
        ' An empty list returns at once. Otherwise any exception inside the loops is swallowed, so
        ' stages already processed stay updated and the rest are left untouched.
        If ListSw.Count = 0 Then Exit Sub
        Try
            Dim j As Integer, k As Integer
            For k = 0 To Story_number
                For j = 0 To ListSw.Count - 1
                    If ListSw(j).IsActive(k) Then
                        If ListSw(j).WallIndex >= 0 Then
                            ListSw(j).AxialForces(k) = ListSw(j).FxST(k) 'OK2
                            If ListSw(j).Angle > 180 - 17 And ListSw(j).Angle < 180 + 17 Then
                                ListSw(j).AxialForces(k) = ListSw(j).FxST(k)
                            End If
                            If ListSw(j).Angle < 180 - 17 Or ListSw(j).Angle > 180 + 17 Then
                                ListSw(j).AxialForces(k) = ListSw(j).FxST(k)
                            End If
                            If ListSw(j).Type = supp_Type.Fix_top_Fy_Fx Then
                                ListSw(j).AxialForces(k) += ListSw(j).Pthermal(k)
                            End If

                            ' A WallIndexEnd of -1 fails this test whenever WallIndex is 0 or
                            ' more, so a support attached at one end only keeps its start value
                            ' plus any Pthermal.
                            If ListSw(j).WallIndexEnd >= ListSw(j).WallIndex Then
                                ' For non-Fix types the chain keeps the more negative candidate in
                                ' most cases. AxialForces -3 with FxEND 5 gives Min(-3, -5) = -5.
                                ' -3 with FxEND -2 gives Min(-3, -2) = -3. 0 with FxEND 4 gives
                                ' Min(0, -4) = -4. A positive 2 with FxEND 5 reaches the last
                                ' branch and gives Max(2, -5) = 2.
                                If ListSw(j).Type <> 0 Then
#If 1 Then

                                    If ListSw(j).AxialForces(k) < 0 And -ListSw(j).FxEND(k) < 0 Then
                                        ListSw(j).AxialForces(k) = Min(ListSw(j).AxialForces(k), -ListSw(j).FxEND(k))
                                    ElseIf ListSw(j).AxialForces(k) = 0 And ListSw(j).FxEND(k) > 0 Then
                                        ListSw(j).AxialForces(k) = Min(ListSw(j).AxialForces(k), -ListSw(j).FxEND(k))
                                    ElseIf ListSw(j).AxialForces(k) = 0 And ListSw(j).FxEND(k) < 0 Then
                                        ListSw(j).AxialForces(k) = Min(ListSw(j).AxialForces(k), ListSw(j).FxEND(k))
                                    ElseIf ListSw(j).AxialForces(k) < 0 And ListSw(j).FxEND(k) < 0 Then
                                        ListSw(j).AxialForces(k) = Min(ListSw(j).AxialForces(k), ListSw(j).FxEND(k))
                                    ElseIf ListSw(j).AxialForces(k) < 0 And ListSw(j).FxEND(k) = 0 Then
                                        ListSw(j).AxialForces(k) = Min(ListSw(j).AxialForces(k), ListSw(j).FxEND(k))
                                    Else
                                        ListSw(j).AxialForces(k) = Max(ListSw(j).AxialForces(k), -ListSw(j).FxEND(k))
                                    End If

#End If

                                    ' Hinge adds Pthermal after the merge, whereas Fix_top_Fy_Fx
                                    ' adds it before. The thermal part therefore takes part in the
                                    ' comparison for Fix_top_Fy_Fx but not for Hinge.
                                    If ListSw(j).Type = supp_Type.Hinge Then
                                        ListSw(j).AxialForces(k) += ListSw(j).Pthermal(k) 'OK2
                                    End If
                                Else
                                    ' In this branch Type is 0 (Fix), so the result is the larger
                                    ' of the negated start value and FxEND. For example, start 4
                                    ' and FxEND -1 give Max(-4, -1) = -1.
                                    If ListSw(j).Type = 0 Then
                                        ListSw(j).AxialForces(k) = Max(-ListSw(j).AxialForces(k), ListSw(j).FxEND(k))
                                    Else
                                        ListSw(j).AxialForces(k) = Max(ListSw(j).AxialForces(k), ListSw(j).FxEND(k))
                                    End If
                                End If

                            End If
                        ElseIf ListSw(j).WallIndex = 1 And ListSw(j).WallIndexEnd < 0 Then
                            ListSw(j).AxialForces(k) = -ListSw(j).FxST(k)
                            If ListSw(j).Angle > 180 - 17 And ListSw(j).Angle < 180 + 17 Then
                                ListSw(j).AxialForces(k) = ListSw(j).FxST(k)
                            End If
                            If ListSw(j).Angle < 180 - 17 Or ListSw(j).Angle > 180 + 17 Then
                                ListSw(j).AxialForces(k) = ListSw(j).FxST(k)
                            End If
                            If ListSw(j).WallIndexEnd = 0 Then
                                ListSw(j).AxialForces(k) = Abs(Max(ListSw(j).AxialForces(k), -ListSw(j).FxEND(k)))

                            End If
                            If ListSw(j).Type = supp_Type.Fix_top_Fy_Fx Then
                                ListSw(j).AxialForces(k) += ListSw(j).Pthermal(k)
                            End If
                        End If
                    Else
                        ' An inactive support carries no force in stage k, so all three of its
                        ' stage entries are cleared.
                        ListSw(j).AxialForces(k) = 0
                        ListSw(j).FxST(k) = 0
                        ListSw(j).FxEND(k) = 0
                    End If

                Next
            Next


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Averages reactions among joints whose supports share load. SUPP maps each joint position to
    ''' an index in ListSw, using a negative value for a joint without a support, and Rx holds one
    ''' reaction per joint position. A joint's group is itself plus the partner its support names
    ''' through SharedSupportIndex, or plus every joint whose support names it. Each joint whose
    ''' group has two or more members is set to the group's reaction sum divided by the group size.
    ''' </summary>
    Public Sub RedistributeSharedReactions(ByRef SUPP() As Integer, ByRef ListSw As List(Of SoilReinforcement.Support), ByRef Rx() As Double)
        Dim j As Integer, ReactionCount() As Integer, JointCount As Integer, JointReactions As List(Of Integer), Flag As Boolean, Fx_sh() As Double, sp_index As Integer
        ' JointCount is the upper bound, so a single joint gives 0 and returns unchanged. The same
        ' happens when no joint's support has ShareReactionload.
        JointCount = SUPP.GetUpperBound(0)
        If JointCount = 0 Then Exit Sub

        Flag = True
        For j = 0 To JointCount
            If SUPP(j) >= 0 AndAlso ListSw(SUPP(j)).ShareReactionload Then Flag = False
        Next
        If Flag Then Exit Sub
        JointReactions = New List(Of Integer)
        ' Fx_sh is filled from Rx through GeometryHelpers.Array_Copy, and each entry then
        ' accumulates partner reactions. ReactionCount starts at 1 for the joint itself and grows
        ' by one per partner.
        GeometryHelpers.Array_Copy(Rx, Fx_sh, 3)
        ReDim ReactionCount(JointCount)
        For j = 0 To JointCount
            JointReactions.Add(SUPP(j))
            ReactionCount(j) = 1
        Next
        Dim i As Integer, spi As Integer
        For i = 0 To JointCount
            sp_index = SUPP(i)
            If sp_index >= 0 Then
                ' A support that names another support as partner looks up the first other joint
                ' holding that support and adds its reaction. A partner that is not present among
                ' the joints adds nothing.
                If ListSw(sp_index).ShareReactionload _
                   And ListSw(sp_index).SharedSupportIndex >= 0 _
                   And ListSw(sp_index).SharedSupportIndex <> sp_index Then

                    If JointReactions.Contains(ListSw(sp_index).SharedSupportIndex) Then
                        For j = 0 To JointReactions.Count - 1
                            If JointReactions(j) = ListSw(sp_index).SharedSupportIndex And j <> i Then
                                spi = j
                                Exit For
                            End If
                        Next
                        ReactionCount(i) += 1
                        Fx_sh(i) += Rx(spi)

                    End If
                Else
                    ' Otherwise this joint collects every other joint whose sharing support names
                    ' this joint's support. Example: joints 0 and 1 hold supports 3 and 5, support
                    ' 3 shares with 5, and Rx = {10, 20}. Joint 0 gets (10 + 20) / 2 and joint 1
                    ' gets (20 + 10) / 2, so both become 15.
                    For j = 0 To JointCount
                        If j <> i And SUPP(j) >= 0 AndAlso (ListSw(SUPP(j)).ShareReactionload And ListSw(SUPP(j)).SharedSupportIndex = sp_index And ListSw(SUPP(j)).SharedSupportIndex >= 0) Then
                            ReactionCount(i) += 1
                            Fx_sh(i) += Rx(j)
                        End If
                    Next
                End If
            End If
        Next

        ' Joints with no partner keep their original reaction. All reads of Rx happen before any
        ' write here, so the order of the joints does not change the result.
        For j = 0 To JointCount
            If ReactionCount(j) > 1 Then
                Rx(j) = Fx_sh(j) / ReactionCount(j)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns Mtop_i plus the moment about node i of the loads on nodes G to i - 1, using stage
    ''' column kio of NodalStressF, NodalStressE and ShearLoadQl. Each segment n carries a linear
    ''' load running from NodalStressF(n) at node n to NodalStressE(n + 1) at node n + 1. That load
    ''' is split into a rectangle acting at the segment's middle and a triangle acting at two thirds
    ''' of its length. The point load at node n acts at distance d1. When i is not greater than G
    ''' the loops do not run and Mtop_i is returned.
    ''' </summary>
    Public Function Mtop_about_i_WallResults(ByVal i As Integer, ByVal G As Integer, ByRef G_Frame As WallAnalysis.WallSolver, ByVal Mtop_i As Double, ByVal t As Integer, ByRef gw As WallAnalysis.RetainingWall, ByRef kio As Integer) As Double
        Dim N As Integer = 0
        N = G_Frame.RES.EL.GetUpperBound(0)
        Mtop_about_i_WallResults = Mtop_i
        Dim _mio As Double
        ' For an inclined wall both distances are divided by ReturnWallInclinedCosSine(gw), so
        ' lever arms are measured along the wall; the formula is otherwise the same.
        If gw.WallIsInclined Then
            Dim di As Double = 1 / ReturnWallInclinedCosSine(gw)
            For n = G To i - 1
                Dim d1 As Double, d2 As Double
                d1 = (G_Frame.RES.EL(n) - G_Frame.RES.EL(i)) * di
                d2 = (G_Frame.RES.EL(n) - G_Frame.RES.EL(n + 1)) * di
                ' Worked case: EL(n) = 10, EL(i) = EL(n + 1) = 8, NodalStressF 3 and NodalStressE
                ' 5 give d1 = d2 = 2. The rectangle adds 2 × 3 × (2 − 1) = 6 and the triangle adds
                ' 0.5 × 2 × 2 × (2 − 4/3) ≈ 1.33, so about 7.33 is added in total.
                _mio = d2 * G_Frame.NodalStressF(n, kio) * (d1 - d2 / 2) + 0.5 * (G_Frame.NodalStressE(n + 1, kio) - G_Frame.NodalStressF(n, kio)) * d2 * (d1 - 2 * d2 / 3)
                Mtop_about_i_WallResults += _mio
                Mtop_about_i_WallResults += G_Frame.ShearLoadQl(n, kio) * d1
            Next
        Else
            For n = G To i - 1
                Dim d1 As Double, d2 As Double
                d1 = (G_Frame.RES.EL(n) - G_Frame.RES.EL(i))
                d2 = (G_Frame.RES.EL(n) - G_Frame.RES.EL(n + 1))
                _mio = d2 * G_Frame.NodalStressF(n, kio) * (d1 - d2 / 2) + 0.5 * (G_Frame.NodalStressE(n + 1, kio) - G_Frame.NodalStressF(n, kio)) * d2 * (d1 - 2 * d2 / 3)
                Mtop_about_i_WallResults += _mio
                Mtop_about_i_WallResults += G_Frame.ShearLoadQl(n, kio) * d1
            Next
        End If
    End Function
    ''' <summary>Support types as Support.Type holds them; Fix 0 and Fix_bot 4 as the Select Case notes them, 7 to 10 are the further types those cases take by number</summary>
    Private Enum supp_Type
        Fix = 0
        Hinge = 1
        Hinge_top = 2
        Hinge_bot = 3
        Fix_bot = 4
        Fix_top_Fy_Fx = 5
        Fix_top_Fy_Fx_Fz = 6
    End Enum
End Module
