' Sets the free (unbonded) length of tieback anchors that are not connected to a heel block. It
' works from each wall's stage geometry and from the soil sampled at the wall toe.
' AutoSizeTiebackSupports writes the result straight into each qualifying entry of Supports2; its
' FWT argument picks a correction factor or a bond elevation. MinLengthTiebackSupports applies the
' same length formula, but only for walls 0 and 1, and returns one value per support in a
' caller-supplied array. Both methods read Supports2, Walls and ProjectInfo, and expect each
' stage's LeftSurface and RightSurface to be populated first.
Partial Module SummaryTableBuilder
    Partial Public Class DesignSection

        ''' <summary>
        ''' Read by MinLengthTiebackSupports, where -1 switches the correction factor to resource
        ''' 286.
        ''' </summary>
        Public LoadCase As Integer
        ''' <summary>
        ''' Used by AutoSizeTiebackSupports as the bond elevation when FWT is 3.
        ''' </summary>
        Public ScaleFactor As Double

#Region "Tiebacks"

        ''' <summary>
        ''' Stores a free length in each tieback support whose Type is 0, whose WallIndexEnd is
        ''' negative and that is not connected to a heel block. Supports2 is changed in place;
        ''' nothing is returned.
        ''' </summary>
        Sub AutoSizeTiebackSupports(ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SPT As BoringHelpers.Boring, ByRef FWT As Integer, ByRef U As Boolean, ByRef Project As CountryLookup.ProjectModel)

            'Setting Free length

            Dim j, i As Integer
            Dim Fh As Double
            Dim TiebackAlpha As Double
            Dim TiebackDy As Double
            Dim LpossibleStages() As Integer
            Dim Lfree_allow As Double
            Dim Lfree As Double
            Dim b1 As Double
            Dim CASE_1 As SoilCodeDefaults.SoilCodeSet
            Dim soil As EarthPressure.SoilLayer2  ' A representative soil mass near the tieback under consideration
            Dim GR As Double
            Dim bond_elev As Double
            Dim use_bond As Boolean
            Dim Factor_double_line As Integer
            Dim CorrFactKf As Double
            Dim Theta As Double
            Dim UR_anch As Integer
            Try
                ' If Supports2 is Nothing, Count throws, UR_anch becomes -1 and the method does
                ' nothing.
                UR_anch = Me.Supports2.Count - 1
            Catch ex As Exception
                UR_anch = -1
            End Try
            'Set Trace points for tieback anchors
            Dim NtbList As Integer
            If UR_anch >= 0 Then
                NtbList = -1
                For j = 0 To UR_anch
                    ' LpossibleStages collects Supports2 indices, not stage numbers. Only these
                    ' candidates are visited in the later tieback loop.
                    If Me.Supports2(j).Type = 0 AndAlso Me.Supports2(j).WallIndexEnd < 0 Then
                        NtbList += 1
                        ReDim Preserve LpossibleStages(NtbList)
                        LpossibleStages(NtbList) = j
                    End If
                Next
                If NtbList >= 0 Then
                    CorrFactKf = BinaryResources.GetDouble(82)
                    Dim UnitLength As Double
                    UnitLength = BinaryResources.GetDouble(96)
                    ' For unit systems above 1, the minimum free length is resource 60 scaled by
                    ' the ratio of MaterialTable L values, then rounded to 2 places. Otherwise
                    ' resource 96 is used.
                    If Me.ProjectInfo.UnitSystem > 1 Then
                        UnitLength =
                            BinaryResources.GetDouble(60) * UnitConversions.MaterialTable(Me.ProjectInfo.UnitSystem - 1).L / UnitConversions.MaterialTable(1).L
                        UnitLength = Math.Round(UnitLength, 2)
                    End If
                    ' CASE_1 is a single case cloned from ColumnList(0).Cases(0), with every
                    ' factor overwritten by resource 9. It is passed only to SoilAt_XYZ.
                    CASE_1 = New SoilCodeDefaults.SoilCodeSet
                    CASE_1.ResetCases(1)
                    CASE_1.Cases(0) = SoilCodeDefaults.ColumnList(0).Cases(0).Clone
                    CASE_1.Cases(0).F_ANCH_P = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_ANCH_T = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_C = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_EQ = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Fr = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_LP = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_LV = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Su = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Wall = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_gDSTAB = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_gSTAB = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_RES = BinaryResources.GetDouble(9)
                    ' bond_elev matters only when use_bond becomes True, in cases 2 and 3.
                    bond_elev = BinaryResources.GetDouble(8)
                    ' FWT values not listed keep the factor set just above. In case 2, if no
                    ' boring layer matches, use_bond stays False and the formula path is used
                    ' instead.
                    Select Case FWT
                        Case 0
                            CorrFactKf = BinaryResources.GetDouble(82)
                        Case 1
                            CorrFactKf = BinaryResources.GetDouble(286)
                        Case 2
                            ' Boring layers are scanned from index 1 through Nlayers. The
                            ' elevation of the first layer whose soil type equals GetInt(16)
                            ' becomes the bond elevation.
                            For j = 1 To SPT.Nlayers
                                If Soils(SPT.Layers(j).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                                    bond_elev = SPT.Layers(j).EL
                                    use_bond = True
                                    Exit For
                                End If
                            Next
                        Case 3
                            use_bond = True
                            bond_elev = Me.ScaleFactor
                        Case 4
                            Dim a1 As Double
                            ' a1 starts at 0, so with no EQ_Use stage the factor reduces to
                            ' resource 82 times resource 9.
                            For i = 0 To Me.GetNumberOfStages
                                If Me.Walls(0).Stages(i).EQ_Use Then
                                    a1 = Math.Max(a1, Math.Abs(Me.Walls(0).Stages(i).EQ_ax))
                                End If
                            Next
                            CorrFactKf = BinaryResources.GetDouble(82) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(83) * a1)
                        Case 5
                            CorrFactKf = BinaryResources.GetDouble(82)
                        Case 6
                            CorrFactKf = BinaryResources.GetDouble(16)
                    End Select
                    ' These running maxima, and Factor_double_line, are declared outside the wall
                    ' loop. Yt is reset for each wall, so its first stage sets them all anew.
                    Dim Yt, ytall, Htb As Double
                    ' Nd runs from 0 through GetNumberOfWalls inclusive, and each tieback is
                    ' handled only in the pass for its own WallIndex.
                    For Nd As Integer = 0 To Me.GetNumberOfWalls
                        Yt = 0
                        For i = 0 To Me.GetNumberOfStages
                            Dim g As Integer
                            g = Me.Walls(Nd).Stages(i).LeftSurface.GetUpperBound(0)
                            Dim loclen As Double
                            Dim Y0, Y1 As Double
                            ' Y0 and Y1 are the higher and lower of the last LeftSurface point and
                            ' the first RightSurface point. loclen is their height difference.
                            Y0 = Math.Max(Me.Walls(Nd).Stages(i).LeftSurface(g).Y, Me.Walls(Nd).Stages(i).RightSurface(0).Y)
                            Y1 = Math.Min(Me.Walls(Nd).Stages(i).LeftSurface(g).Y, Me.Walls(Nd).Stages(i).RightSurface(0).Y)
                            loclen = Y0 - Y1
                            ' Because loclen is never negative and Yt starts at 0, the first stage
                            ' always qualifies. With >=, a later stage wins a tie.
                            If loclen >= Yt Then
                                Yt = loclen
                                ytall = Y1
                                Factor_double_line = i
                                ' Htb is the lower surface elevation minus the wall toe (Top - L),
                                ' floored at resource 8.
                                Htb = Math.Max(Y1 - (Me.Walls(Nd).MyWall.Top - Me.Walls(Nd).MyWall.L), BinaryResources.GetDouble(8))
                            End If
                        Next
                        Dim sb = Me.Walls(Nd).MyWall.Top - Me.Walls(Nd).MyWall.L
                        ' Soil is sampled at the wall's X and toe elevation for the governing
                        ' stage found above.
                        soil = UnitConversions.SoilAt_XYZ(
                        Factor_double_line, Me.Walls(Nd).MyWall.X, sb,
                        Me.Walls(Nd).Stages(Factor_double_line), SPT, Me.Walls(Nd).MyWall, Soils, CASE_1, False, Me, U,
                        False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        ' The friction angle is scaled by resource Code10 over resource 90 before
                        ' it feeds Theta.
                        Fh = soil.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
                        ' This is an angle passed to Math.Tan at 159. It is saved in Theta_tbKp_a
                        ' because Fh is overwritten with Yt inside the loop.
                        Theta = BinaryResources.GetDouble(231) - Fh / BinaryResources.GetDouble(Code11)
                        Dim Theta_tbKp_a = Theta
                        For i = 0 To NtbList
                            Dim itb As Integer
                            itb = LpossibleStages(i)

                            ' The WallIndex = Nd test keeps a tieback from being sized once for
                            ' every wall.
                            If Me.Supports2(itb).IsConnectedToHeelBlock = False AndAlso (Me.Supports2(itb).WallIndexEnd < 0 And Me.Supports2(itb).WallIndex = Nd) Then
                                TiebackAlpha = Me.Supports2(itb).Angle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
                                Me.Walls(Nd).MyWall.WallWidth()
                                Lfree_allow = Htb
                                TiebackDy = Me.Supports2(itb).Elevation - ytall
                                ' Fh and Theta are reloaded for each tieback because the formula
                                ' below uses Fh as a height, not an angle.
                                Fh = Yt
                                Theta = Theta_tbKp_a
                                If use_bond = False Then

                                    ' GR equals |cos α|. Example: Kf=0.2, Yt=6, elevation 10,
                                    ' ytall 4 (Dy=6), Htb=2, sin α=0.26, |cos α|=0.97, tan θ=1.
                                    ' That gives 1.2 + 8/1.23 = 7.70, which is then raised to at
                                    ' least UnitLength and rounded to 2 places.
                                    GR = (Math.Cos(TiebackAlpha) * Math.Cos(TiebackAlpha)) / (Math.Abs(Math.Cos(TiebackAlpha)))
                                    b1 = Math.Sin(TiebackAlpha)
                                    Lfree = CorrFactKf * Fh + (TiebackDy + Lfree_allow) / (b1 + GR / Math.Tan(Theta))
                                    Lfree = Math.Max(Lfree, UnitLength)
                                    Lfree = Math.Round(Lfree, 2)
                                    Me.Supports2(itb).Lfree = Lfree
                                ElseIf Math.Sin(TiebackAlpha) > BinaryResources.GetDouble(69) Then
                                    Lfree = (Me.Supports2(itb).Elevation - bond_elev) / Math.Sin(TiebackAlpha)
                                    Lfree = Math.Round(Lfree, 2)
                                    ' A result below resource 8, for example when bond_elev lies
                                    ' above the support, is discarded and the previous Lfree kept.
                                    ' No UnitLength minimum applies on this path.
                                    If Lfree >= BinaryResources.GetDouble(8) Then
                                        Me.Supports2(itb).Lfree = Lfree
                                    End If
                                End If

                            End If
                        Next i
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Computes the same free length as the formula path of AutoSizeTiebackSupports, without
        ''' FWT or bond elevation, and leaves Supports2 untouched. Results go into Lfree, indexed
        ''' like Supports2. Only wall 0, and wall 1 when UseRightWall is set, are considered.
        ''' </summary>
        Sub MinLengthTiebackSupports(ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SPT As BoringHelpers.Boring, ByRef Lfree() As Double, ByRef U As Boolean, ByRef Project As CountryLookup.ProjectModel)
            Dim j, k, i As Integer
            Dim Fh, Fh0, Fh1 As Double
            Dim TiebackAlpha As Double
            Dim TiebackDy As Double
            Dim LpossibleStages() As Integer
            Dim Lfree_allow As Double
            Dim CASE_1 As SoilCodeDefaults.SoilCodeSet
            Dim Yt0, Yt1, ytall0, ytall1 As Double
            Dim Htb1, Htb0 As Double
            Dim soil As EarthPressure.SoilLayer2  ' A representative soil mass near the tieback under consideration
            Dim GR As Double
            Dim b1 As Double
            Dim Lf As Double
            Dim iFactor_double_line As Integer, jFactor_double_line As Integer
            Dim CorrFactKf As Double
            Dim Theta As Double
            Dim sb As Double

            'Set Trace points for tieback anchors
            Dim UR_anch As Integer
            Dim NtbList As Integer
            Try
                ' A Nothing Supports2 makes Count throw, which leaves UR_anch at -1 and Lfree
                ' unchanged.
                UR_anch = Me.Supports2.Count - 1
            Catch ex As Exception
                UR_anch = -1
            End Try
            If UR_anch >= 0 Then
                NtbList = -1
                For j = 0 To UR_anch
                    ' Same candidate filter as in AutoSizeTiebackSupports: Type 0 and no
                    ' WallIndexEnd.
                    If Me.Supports2(j).Type = 0 AndAlso Me.Supports2(j).WallIndexEnd < 0 Then
                        NtbList = NtbList + 1
                        ReDim Preserve LpossibleStages(NtbList)
                        LpossibleStages(NtbList) = j
                    End If
                Next
                If NtbList >= 0 Then
                    CorrFactKf = BinaryResources.GetDouble(82)
                    Dim UnitLength As Double
                    UnitLength = BinaryResources.GetDouble(96)
                    If Me.ProjectInfo.UnitSystem > 1 Then
                        UnitLength =
                            BinaryResources.GetDouble(60) * UnitConversions.MaterialTable(Me.ProjectInfo.UnitSystem - 1).L / UnitConversions.MaterialTable(1).L
                        UnitLength = Math.Round(UnitLength, 2)
                    End If
                    ' Same single-case soil code set as in AutoSizeTiebackSupports, built with the
                    ' sizing constructor instead of ResetCases.
                    CASE_1 = New SoilCodeDefaults.SoilCodeSet(1)
                    CASE_1.Cases(0) = SoilCodeDefaults.ColumnList(0).Cases(0).Clone
                    CASE_1.Cases(0).F_ANCH_P = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_ANCH_T = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_C = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_EQ = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Fr = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_LP = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_LV = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Su = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_Wall = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_gDSTAB = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_gSTAB = BinaryResources.GetDouble(9)
                    CASE_1.Cases(0).F_RES = BinaryResources.GetDouble(9)
                    ' LoadCase -1 takes the factor that FWT = 1 selects in
                    ' AutoSizeTiebackSupports. Any other value keeps resource 82.
                    If Me.LoadCase = -1 Then
                        CorrFactKf = BinaryResources.GetDouble(286)
                    End If

                    ' One pass over the stages finds the governing stage for both walls. Yt0 and
                    ' Yt1 start at 0, so the first stage always sets the values for each wall.
                    For i = 0 To Me.GetNumberOfStages
                        Dim g0, g1 As Integer
                        g0 = Me.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)
                        Dim loclen0, loclen1 As Double
                        Dim Y00, Y10, Y01, Y11 As Double
                        Y00 = Math.Max(Me.Walls(0).Stages(i).LeftSurface(g0).Y, Me.Walls(0).Stages(i).RightSurface(0).Y)
                        Y10 = Math.Min(Me.Walls(0).Stages(i).LeftSurface(g0).Y, Me.Walls(0).Stages(i).RightSurface(0).Y)
                        loclen0 = Y00 - Y10
                        If loclen0 >= Yt0 Then
                            Yt0 = loclen0
                            ytall0 = Y10
                            jFactor_double_line = i
                            Htb0 = Math.Max(Y10 - (Me.Walls(0).MyWall.Top - Me.Walls(0).MyWall.L), BinaryResources.GetDouble(8))
                        End If
                        ' Wall 1 data is gathered only when UseRightWall is set. Otherwise its
                        ' maxima stay 0.
                        If Me.UseRightWall Then
                            g1 = Me.Walls(1).Stages(i).LeftSurface.GetUpperBound(0)
                            Y01 = Math.Max(Me.Walls(1).Stages(i).LeftSurface(g1).Y, Me.Walls(1).Stages(i).RightSurface(0).Y)
                            Y11 = Math.Min(Me.Walls(1).Stages(i).LeftSurface(g1).Y, Me.Walls(1).Stages(i).RightSurface(0).Y)
                            loclen1 = Y01 - Y11
                            If loclen1 >= Yt1 Then
                                Yt1 = loclen1
                                ytall1 = Y11
                                iFactor_double_line = i
                                Htb1 = Math.Max(Y11 - (Me.Walls(1).MyWall.Top - Me.Walls(1).MyWall.L), BinaryResources.GetDouble(8))
                            End If
                        End If
                    Next

                    ' Soil is sampled at wall 0's toe for its governing stage, as in
                    ' AutoSizeTiebackSupports.
                    sb = Me.Walls(0).MyWall.Top - Me.Walls(0).MyWall.L
                    soil = UnitConversions.SoilAt_XYZ(
                    jFactor_double_line, Me.Walls(0).MyWall.X, sb,
                    Me.Walls(0).Stages(jFactor_double_line), SPT, Me.Walls(0).MyWall, Soils, CASE_1, False, Me, U,
                    False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                    Fh0 = soil.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
                    ' Without a right wall, Fh1 stays 0 and so does Theta_tbKpal.
                    If UseRightWall Then
                        sb = Me.Walls(1).MyWall.Top - Me.Walls(1).MyWall.L
                        soil = UnitConversions.SoilAt_XYZ(
                        iFactor_double_line, Me.Walls(1).MyWall.X, sb,
                        Me.Walls(1).Stages(iFactor_double_line), SPT, Me.Walls(1).MyWall, Soils, CASE_1, False, Me, U,
                        False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        Fh1 = soil.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)

                    End If

                    ' The caller's array is replaced, sized to all supports and filled with
                    ' resource 3. Supports that are skipped below keep that value.
                    ReDim Lfree(Me.Supports2.Count - 1)
                    For j = 0 To Me.Supports2.Count - 1
                        Lfree(j) = BinaryResources.GetDouble(3)
                    Next
                    Theta = BinaryResources.GetDouble(231) - Fh0 / BinaryResources.GetDouble(Code11)
                    Dim Theta_tbKp_a0 = Theta
                    Dim Theta_tbKpal As Double
                    If UseRightWall Then
                        Theta_tbKpal = BinaryResources.GetDouble(231) - Fh1 / BinaryResources.GetDouble(Code11)
                    End If

                    For j = 0 To NtbList
                        k = LpossibleStages(j)
                        ' The WallIndexEnd test repeats the list filter. Heel-connected tiebacks
                        ' are still skipped here.
                        If Me.Supports2(k).IsConnectedToHeelBlock = False AndAlso Me.Supports2(k).WallIndexEnd < 0 Then
                            TiebackAlpha = Me.Supports2(k).Angle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
                            ' Geometry, height and angle are taken from the wall the tieback
                            ' belongs to.
                            If Me.Supports2(k).WallIndex = 0 Then
                                Me.Walls(0).MyWall.WallWidth()
                                Lfree_allow = Htb0
                                TiebackDy = Me.Supports2(k).Elevation - ytall0
                                Fh = Yt0
                                Theta = Theta_tbKp_a0

                            ElseIf Me.Supports2(k).WallIndex = 1 Then
                                Me.Walls(1).MyWall.WallWidth()
                                Lfree_allow = Htb1
                                TiebackDy = Me.Supports2(k).Elevation - ytall1
                                Fh = Yt1
                                Theta = Theta_tbKpal
                            End If

                            ' Same expression as the formula path of AutoSizeTiebackSupports:
                            ' Kf·Yt + (Dy + Htb)/(sin α + |cos α|/tan θ), raised to at least
                            ' UnitLength and rounded to 2 places.
                            GR = (Math.Cos(TiebackAlpha) * Math.Cos(TiebackAlpha)) / (Math.Abs(Math.Cos(TiebackAlpha)))
                            b1 = Math.Sin(TiebackAlpha)
                            Lf = CorrFactKf * Fh + (TiebackDy + Lfree_allow) / (b1 + GR / Math.Tan(Theta))
                            Lf = Math.Max(Lf, UnitLength)
                            Lf = Math.Round(Lf, 2)
                            Lf = Math.Round(Lf, 2)
                            Lfree(k) = Math.Round(Lf, 2)

                        End If
                    Next

                End If
            End If


        End Sub
#End Region
    End Class
End Module
