Imports System.Drawing.Drawing2D

Partial Module WallStressCalculator
    ''' <summary>
    ''' Çizgisel deformasyonlar ve mesnet çubuk kuvvetleri için çizene fonksiyon
    ''' B: Eleman İndex
    ''' C= Eksen Ölçek Parametresi
    ''' D= Eksen Parametresi
    ''' F-G İlk kordinat değeri
    ''' </summary>
    Public Sub Draw_MyXaxis_RT_Wall(ByRef PG As Graphics, ByVal B As Integer, ByRef C() As GraphDrawing2.GraphSettings, ByVal D As GraphDrawing2.GraphSettings, ByRef E() As Integer, ByVal F As Integer, ByVal G As Integer, ByVal H As Boolean, ByVal I As Integer, ByRef J As ProjectInfoHelper.ProjectInfo2, ByRef K As SummaryTableBuilder.DesignSection, ByRef L As Font, ByRef M As Font, Optional N As Boolean = False, Optional ByRef O() As GraphDrawing2.GraphSettings = Nothing)
        Dim A As Integer
        Dim t As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Z As String = ""
        ' Despite the names, _Max gathers the lower, non-positive end of an axis and _Min the
        ' upper end: _Max is folded with Math.Min or negated, and it ends up in Xmin at the bottom
        ' of the loop.
        Dim _Max As Double, _Min As Double
        Dim a1 As Double, a2 As Double, a3 As Double
        Dim zm1 As Double
        Dim zm2 As Double
        Dim RightWall As Boolean
        Dim ISIPUNY As Boolean
        Dim NalanSayi As Integer
        Dim Hhj As Integer
        Dim LastWall As Integer
        Dim FinX As Integer

        ' The base settings D supply the pixel scales and origin used below. Each result axis
        ' later copies D's vertical scale and limits but gets its own horizontal scale.
        Dim kx As Double = D.XScale
        Dim ky As Double = D.YScale
        Dim QW_Origin As Double = D.Xmin
        Dim DF As New System.Drawing.SolidBrush(Color.Black)

        Dim StartOX As Integer
        Dim Qwm As Double
        Dim StartOY As Integer

        ' This is the pixel column of wall I. For example, F=40, wall X=12, Xmin=2 and kx=10 give
        ' 40+10*10=140. The axis zero of every result axis is placed here.
        StartOX = F + (K.Walls(I).MyWall.X - QW_Origin) * kx
        ' Qwm is the elevation the axes hang from. It is the wall top, shifted by the custom
        ' difference when the design asks for a custom result axis elevation.
        Qwm = K.Walls(I).MyWall.Top
        If K.UseCustomResultAxisElevation Then
            Qwm += K.CustomAxisElevationDifference
        End If

        ' Ymax minus Qwm flips the elevation into screen rows. For example, G=30, Ymax=20, Qwm=15
        ' and ky=8 give row 70.
        StartOY = G + (D.Ymax - Qwm) * ky

        ' FinX is the right pixel limit that the positive side of an axis may reach. It comes from
        ' stage 0's right X limit, measured from the first left-surface point rather than from
        ' QW_Origin.
        FinX = F + (K.Walls(I).Stages(0).GetRightXLimit() - K.Walls(I).Stages(0).LeftSurface(0).X) * kx


        ' When all walls are drawn, wall 0's right limit is cut down to a point part-way towards
        ' wall 1. That fraction is the ratio of two BinaryResources values. This path reads
        ' Walls(1), so a second wall must exist.
        If H = True AndAlso K.GetNumberOfWalls() > 0 Then
            Select Case I
                Case 0
                    FinX = Math.Min(FinX, F + (K.Walls(0).MyWall.X + (K.Walls(1).MyWall.X - K.Walls(0).MyWall.X) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43) - QW_Origin) * kx)
            End Select
        End If

        'First ax
        Dim CXOX As Boolean

        ' -1 means no axis. Any of the flags checked next turns on slot 0, which gets axis type 0.
        NalanSayi = -1

        If UnitConversions.MemberFlags(0) = True Then
            NalanSayi = 0
        End If

        If UnitConversions.MemberFlags(1) = True Then
            NalanSayi = 0
            ' CXOX, RightWall and ISIPUNY only record which flags were set. They are passed on to
            ' Set_RT_Wall_ResultScale.
            CXOX = True
        End If

        If UnitConversions.MemberFlags(2) = True Then
            NalanSayi = 0
            CXOX = True
        End If

        If UnitConversions.MemberFlags(BinaryResources.GetInt(17)) = True Then
            NalanSayi = 0
            RightWall = True
        End If

        If UnitConversions.MemberFlags(BinaryResources.GetInt(18)) = True Then NalanSayi = 0
        If UnitConversions.MemberFlags(BinaryResources.GetInt(69)) = True Then NalanSayi = 0

        If UnitConversions.MemberFlags(BinaryResources.GetInt(262)) = True Then
            NalanSayi = 0
            ISIPUNY = True
        End If

        'SOL EKSENLER(M?)
        If NalanSayi >= 0 Then
            ' E is passed ByRef, so the caller sees the resized list of axis types. Slot
            ' NalanSayi, which is 0 here, is set to type 0.
            ReDim Preserve E(NalanSayi)
            E(NalanSayi) = 0
        End If
        ' Each set flag in this index range appends one axis. The flag at index GetInt(69) is
        ' excluded. The axis type is the flag index minus GetInt(18), and the Select Case on
        ' E(CST) below uses it.
        For A = BinaryResources.GetInt(19) To BinaryResources.GetInt(21)
            If UnitConversions.MemberFlags(A) And (A = BinaryResources.GetInt(69)) = False Then
                NalanSayi += 1
                ReDim Preserve E(NalanSayi)
                E(NalanSayi) = A - BinaryResources.GetInt(18)
            End If
        Next
        ' Either of these two flags adds a single type 4 axis. If both are set, the axis is still
        ' added only once.
        If UnitConversions.MemberFlags(BinaryResources.GetInt(74)) Or UnitConversions.MemberFlags(BinaryResources.GetInt(80)) Then
            NalanSayi += 1
            ReDim Preserve E(NalanSayi)
            E(NalanSayi) = 4
        End If
        ' array(CST) turns True after the first wall that feeds axis CST. Later walls then skip
        ' the seed values and label and only widen the range already collected.
        Dim array(NalanSayi) As Boolean
        For A = 0 To NalanSayi
            array(A) = False
        Next



        If H = True Then
            Hhj = 0
            LastWall = K.GetNumberOfWalls()
        Else
            Hhj = I
            LastWall = I
        End If

        Dim CST As Integer

        'Second ax
        If NalanSayi >= 0 Then
            ' There is one GraphSettings per axis in C. Preserve keeps existing entries, so fields
            ' not set below carry over from earlier calls.
            ReDim Preserve C(NalanSayi)
            For CST = 0 To NalanSayi Step 1
                For t = Hhj To LastWall Step 1
                    ' Only walls whose stage B has fb set affect an axis. If no wall qualifies,
                    ' C(CST) is left unchanged and its array flag stays False.
                    If K.Walls(t).Stages(B).fb Then
                        Select Case E(CST)
                            Case 0

                                If Not array(CST) Then

                                    ' The first contributing wall seeds the bounds, the tick step
                                    ' MinValue, MaxValue and the label part, all chosen by unit
                                    ' system.
                                    Select Case J.UnitSystem
                                        Case 0
                                            _Max = BinaryResources.GetDouble(9)
                                            _Min = BinaryResources.GetDouble(9)
                                            C(CST).MinValue = BinaryResources.GetDouble(9)
                                            C(CST).MaxValue = BinaryResources.GetDouble(1)

                                            Z = "Pierce Shear StrengthU"
                                        Case 4
                                            _Max = BinaryResources.GetDouble(9)
                                            _Min = BinaryResources.GetDouble(9)
                                            C(CST).MinValue = BinaryResources.GetDouble(60)
                                            C(CST).MaxValue = BinaryResources.GetDouble(9)

                                            Z = " (" & J.Grade & ")"
                                        Case Else
                                            _Max = BinaryResources.GetDouble(85)
                                            _Min = BinaryResources.GetDouble(85)
                                            C(CST).MinValue = BinaryResources.GetDouble(87)
                                            C(CST).MaxValue = BinaryResources.GetDouble(85)
                                            Z = " (" & J.Grade & ")"
                                    End Select
                                    ' The label prefix depends on whether StageCount is nonzero.
                                    ' It is added once, when the seed is set.
                                    If UnitConversions.StageCount <> 0 Then
                                        Z = "As,max= " & Z
                                    Else
                                        Z = "AsMax= " & Z
                                    End If
                                End If

                                ' Nodes 0 through GetNd() inclusive are scanned at stage B. Each
                                ' set flag folds its pair of result series into the running
                                ' bounds.
                                For Y = 0 To K.Walls(t).Settings.GetNd()
                                    If UnitConversions.MemberFlags(0) = True Then
                                        zm1 = K.Walls(t).Settings.ActiveSpringsA(Y).R(B)
                                        _Max = System.Math.Max(zm1, _Max)

                                        zm1 = K.Walls(t).Settings.ActiveSpringsB(Y).R(B)
                                        _Max = System.Math.Max(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.PassiveSpringsA(Y).R(B)
                                        _Min = Math.Max(zm2, _Min)

                                        zm2 = K.Walls(t).Settings.PassiveSpringsB(Y).R(B)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    If UnitConversions.MemberFlags(1) = True Then
                                        zm1 = K.Walls(t).Settings.AtRestT(Y, B)
                                        _Max = System.Math.Max(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.AtRestU(Y, B)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    If UnitConversions.MemberFlags(2) = True Then
                                        zm1 = K.Walls(t).Settings.AtRestV(Y, B)
                                        _Max = System.Math.Max(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.ResultsRa(Y, B)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(17)) = True Then
                                        zm1 = K.Walls(t).Settings.WaterPressureO(Y, B)
                                        _Max = System.Math.Max(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.WaterPressureP(Y, B)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    ' Both values enter _Max as magnitudes, while _Min takes them
                                    ' signed.
                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(18)) = True Then
                                        zm1 = K.Walls(t).Settings.SurchargeK(Y, B)
                                        zm2 = K.Walls(t).Settings.SurchargeL(Y, B)

                                        _Max = Math.Max((System.Math.Abs(-zm1)), _Max)
                                        _Max = Math.Max((System.Math.Abs(-zm2)), _Max)

                                        _Min = Math.Max(zm1, _Min)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(69)) = True Then
                                        zm1 = K.Walls(t).Settings.EarthquakeAc(Y, B)
                                        zm2 = K.Walls(t).Settings.EarthquakeAd(Y, B)

                                        _Max = Math.Max(Math.Abs(-zm1), _Max)
                                        _Max = Math.Max(Math.Abs(-zm2), _Max)

                                        _Min = Math.Max(zm1, _Min)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                    ' WaveLoad and LoadZ each feed both bounds: the lower end
                                    ' through Math.Min and the upper end through Math.Max.
                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(262)) = True Then
                                        zm1 = K.Walls(t).Settings.WaveLoad(Y, B)
                                        _Max = Math.Min(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.WaveLoad(Y, B)
                                        _Min = Math.Max(zm2, _Min)

                                        zm1 = K.Walls(t).Settings.LoadZ(Y, B)
                                        _Max = Math.Min(zm1, _Max)

                                        zm2 = K.Walls(t).Settings.LoadZ(Y, B)
                                        _Min = Math.Max(zm2, _Min)
                                    End If
                                Next

                                If K.Walls(t).MyWall.UseRT_Wall Then
                                    ' For RT walls, a3 is taken from Set_RT_Wall_ResultScale as a
                                    ' magnitude, and the range is made symmetric about zero. a3 is
                                    ' not reset between walls or axes. The last value set is what
                                    ' caps XScale for type 0 axes further down.
                                    a3 = Set_RT_Wall_ResultScale(B, K.Walls(t).TieRods, K.Walls(t).Stages(B), D, J, _Min, RightWall, CXOX, ISIPUNY)
                                    a3 = Math.Abs(a3)
                                    _Max = -_Min
                                End If

                            Case 1

                                If Not array(CST) Then

                                    ' Y EKSENİ İÇİN KESME KUVVETİ
                                    Select Case J.UnitSystem
                                        Case 0
                                            _Max = BinaryResources.GetDouble(85)

                                            _Min = BinaryResources.GetDouble(85)
                                            Z = "Pierce Shear Demand"

                                            C(CST).MinValue = BinaryResources.GetDouble(87)
                                            C(CST).MaxValue = BinaryResources.GetDouble(85)

                                        Case 4
                                            _Max = BinaryResources.GetDouble(85)
                                            _Min = BinaryResources.GetDouble(11)
                                            Z = " (" & J.Packaging & ", " & J.Panel & ")"

                                            C(CST).MinValue = BinaryResources.GetDouble(85)
                                            C(CST).MaxValue = BinaryResources.GetDouble(101)
                                        Case Else
                                            _Max = BinaryResources.GetDouble(88)
                                            _Min = BinaryResources.GetDouble(288)
                                            Z = " (" & J.Packaging & ", " & J.Panel & ")"

                                            C(CST).MinValue = BinaryResources.GetDouble(87)
                                            C(CST).MaxValue = BinaryResources.GetDouble(85)
                                    End Select
                                End If
                                ' This True is overwritten by the AutoScale = False further down,
                                ' so it does not last past this pass.
                                C(CST).AutoScale = True

                                For Y = 0 To K.Walls(t).Settings.GetNd()
                                    ' The moment is divided by Spacing and negated. Math.Min keeps
                                    ' the most negative value as the lower end.
                                    zm1 = -((K.Walls(t).Settings.RES.Moment(Y, B) / K.Walls(t).Settings.Spacing))
                                    _Max = Math.Min(zm1, _Max)

                                    If UnitConversions.ForceRecalc = True Then
                                        ' Capacity limits take part only when ForceRecalc is on
                                        ' and the tie rods are not mesh based.
                                        If K.Walls(t).TieRods.Type <> WallNVLType._mesh_based Then
                                            _Max = Math.Min(_Max, ((-K.Walls(t).Settings.RES.CapacityPositive(Y, B) / K.Walls(t).Settings.Spacing)))
                                            _Min = Math.Max(zm1, _Min)
                                            _Min = Math.Max(_Min, ((K.Walls(t).Settings.RES.CapacityNegative(Y, B) / K.Walls(t).Settings.Spacing)))
                                        End If
                                    End If
                                Next


                                ' In metric mode both bounds are replaced outright by ar and as
                                ' per Spacing, and the node scan above is discarded.
                                If UnitConversions.IsMetric = True Then
                                    _Max = (-K.Walls(t).Settings.RES.ar / K.Walls(t).Settings.Spacing)
                                    _Min = (-K.Walls(t).Settings.RES.[as] / K.Walls(t).Settings.Spacing)
                                End If

                                If UnitConversions.StageCount <> 0 Then
                                    Z = "Vu= " & Z
                                Else
                                    Z = "Wu= " & Z
                                End If

                            Case 2

                                If Not array(CST) Then
                                    ' X EKSENİ İÇİN KESME KUVVETİ
                                    Select Case J.UnitSystem
                                        ' A UnitSystem of 1 matches neither case. The seeds and Z
                                        ' then keep their earlier values, which are either the
                                        ' reset values or those from a previous axis.
                                        Case 0
                                            _Max = BinaryResources.GetDouble(85)
                                            _Min = BinaryResources.GetDouble(85)
                                            Z = "Pierce Shear Demand"
                                            C(CST).MinValue = BinaryResources.GetDouble(85)
                                            C(CST).MaxValue = BinaryResources.GetDouble(60)
                                        Case Is >= 2
                                            _Max = BinaryResources.GetDouble(87)
                                            _Min = BinaryResources.GetDouble(85)
                                            Z = " (" & J.Material & ", " & J.Panel & ")"
                                            C(CST).MinValue = BinaryResources.GetDouble(87)
                                            C(CST).MaxValue = BinaryResources.GetDouble(85)
                                    End Select
                                End If

                                ' cy and cz are indexed only by stage, so each wall adds one value
                                ' of each.
                                zm1 = K.Walls(t).Settings.RES.cy(B) / K.Walls(t).Settings.Spacing
                                _Max = Math.Min(zm1, _Max)
                                _Min = Math.Max(zm1, _Min)

                                zm2 = K.Walls(t).Settings.RES.cz(B) / K.Walls(t).Settings.Spacing
                                _Max = Math.Min(zm2, _Max)
                                _Min = Math.Max(zm2, _Min)

                                If UnitConversions.IsMetric = True Then
                                    _Min = Math.Max(_Min, K.Walls(t).Settings.RES.ay / K.Walls(t).Settings.Spacing)
                                    _Max = Math.Min(_Max, K.Walls(t).Settings.RES.ax / K.Walls(t).Settings.Spacing)
                                End If

                                If UnitConversions.IsSolving = True Then
                                    _Min = Math.Max(_Min, K.Walls(t).Settings.RES.an / K.Walls(t).Settings.Spacing)
                                    _Max = Math.Min(_Max, K.Walls(t).Settings.RES.ao / K.Walls(t).Settings.Spacing)
                                End If

                                If UnitConversions.UseLiveUpdate = True Then
                                    If K.Walls(t).TieRods.Type <> WallNVLType._mesh_based Then
                                        ' NaN entries in the positive reserve ratio are skipped.
                                        ' For the rows that are kept, the negative ratio is added
                                        ' as well.
                                        For Y = 0 To K.Walls(t).Settings.RES.ReserveRatioPositive.GetUpperBound(0)
                                            If Not Double.IsNaN(K.Walls(t).Settings.RES.ReserveRatioPositive(Y, B)) Then
                                                _Max = Math.Min(_Max, ((-K.Walls(t).Settings.RES.ReserveRatioPositive(Y, B) / K.Walls(t).Settings.Spacing)))
                                                _Min = Math.Max(zm1, _Min)
                                                _Min = Math.Max(_Min, ((K.Walls(t).Settings.RES.ReserveRatioNegative(Y, B) / K.Walls(t).Settings.Spacing)))
                                            End If
                                        Next
                                    End If
                                End If

                                If UnitConversions.StageCount <> 0 Then
                                    Z = "Vu= " & Z
                                Else
                                    Z = "Wu= " & Z
                                End If
                            Case 3

                                If Not array(CST) Then
                                    ' TÜM NODLARIN MAKSİMUM VALUEleri
                                    Select Case J.UnitSystem
                                        Case 0
                                            _Max = BinaryResources.GetDouble(9)
                                            _Min = BinaryResources.GetDouble(9)
                                            Z = "Smax= "
                                            C(CST).MinValue = BinaryResources.GetDouble(9)
                                            C(CST).MaxValue = BinaryResources.GetDouble(1)
                                        Case Is >= 2
                                            _Max = BinaryResources.GetDouble(11)
                                            _Min = BinaryResources.GetDouble(17)
                                            Z = J.Finish
                                            C(CST).MinValue = BinaryResources.GetDouble(11)
                                            C(CST).MaxValue = BinaryResources.GetDouble(17)
                                    End Select
                                End If

                                ' Each row of the displacement table at stage B widens both
                                ' bounds.
                                For Y = 0 To K.Walls(t).Settings.DisplacementDx.GetUpperBound(0)
                                    zm1 = K.Walls(t).Settings.DisplacementDx(Y, B)
                                    _Max = Math.Min(zm1, _Max)
                                    _Min = Math.Max(zm1, _Min)
                                Next

                                ' Large displacement magnitudes replace the step and MaxValue.
                                ' When both thresholds are passed, the second check runs last, so
                                ' its values win.
                                If Math.Abs(_Max) > BinaryResources.GetDouble(85) Or Math.Abs(_Min) > BinaryResources.GetDouble(85) Then
                                    C(CST).MinValue = BinaryResources.GetDouble(85)
                                    C(CST).MaxValue = BinaryResources.GetDouble(9)
                                End If

                                If Math.Abs(_Max) > BinaryResources.GetDouble(195) Or Math.Abs(_Min) > BinaryResources.GetDouble(195) Then
                                    C(CST).MinValue = BinaryResources.GetDouble(195)
                                    C(CST).MaxValue = BinaryResources.GetDouble(60)
                                End If

                            Case 4

                                If Not array(CST) Then


                                    Select Case J.UnitSystem
                                        Case 0
                                            _Max = BinaryResources.GetDouble(85)
                                            _Min = BinaryResources.GetDouble(85)
                                            Z = "Pierce Shear Demand"
                                            C(CST).MinValue = BinaryResources.GetDouble(85)
                                            C(CST).MaxValue = BinaryResources.GetDouble(60)
                                        Case Is >= 2
                                            _Max = BinaryResources.GetDouble(87)
                                            _Min = BinaryResources.GetDouble(87)
                                            Z = " (" & J.Material & ", " & J.Panel & ")"

                                            C(CST).MinValue = BinaryResources.GetDouble(87)
                                            C(CST).MaxValue = BinaryResources.GetDouble(85)
                                    End Select

                                    ' Both prefixes can apply. The Slip prefix is added last,
                                    ' which gives for example "Max(SlipU)= Max(EBeamU)= ..."
                                    ' before the unit text.
                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(74)) Then
                                        If UnitConversions.StageCount <> 0 Then
                                            Z = "Max(EBeamU)= " & Z
                                        Else
                                            Z = "Max(EBeam)= " & Z
                                        End If
                                    End If

                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(80)) And K.ShapeType = WallShapeTypes._With_BoundaryElement Then
                                        If UnitConversions.StageCount <> 0 Then
                                            Z = "Max(SlipU)= " & Z
                                        Else
                                            Z = "Max(Slip)= " & Z
                                        End If
                                    End If

                                End If

                                zm1 = K.Walls(t).Settings.RES.t(B) / K.Walls(t).Settings.Spacing

                                _Max = Math.Min(zm1, _Max)
                                zm2 = K.Walls(t).Settings.RES.s(B) / K.Walls(t).Settings.Spacing
                                _Min = Math.Max(zm2, _Min)


                                _Max = Math.Min(K.Walls(t).Settings.RES.v(B), _Max)
                                _Min = Math.Max(K.Walls(t).Settings.RES.u(B), _Min)

                                If UnitConversions.IsMetric = True Then

                                    ' In metric mode Pmax and ae replace the bounds built so far.
                                    ' Only the boundary-element values can then widen them again.
                                    _Min = K.Walls(t).Settings.RES.Pmax / K.Walls(t).Settings.Spacing
                                    _Max = K.Walls(t).Settings.RES.ae / K.Walls(t).Settings.Spacing

                                    If UnitConversions.MemberFlags(BinaryResources.GetInt(80)) And K.ShapeType = WallShapeTypes._With_BoundaryElement Then
                                        _Min = Math.Max(K.Walls(t).Settings.RES.aa, _Min)
                                        _Max = Math.Min(K.Walls(t).Settings.RES.ab, _Max)
                                    End If
                                End If

                                ' With fo set, the last row of StressBb and the negated first row
                                ' of StressBd also bound the axis.
                                If K.Walls(t).Stages(B).fo Then

                                    _Min = System.Math.Max(_Min, K.Walls(t).Settings.StressBb(K.Walls(t).Settings.StressBb.GetUpperBound(0), B) / K.Walls(t).Settings.Spacing)
                                    _Max = System.Math.Min(_Max, -K.Walls(t).Settings.StressBd(0, B) / K.Walls(t).Settings.Spacing)

                                End If

                        End Select

                        'Birim Buyukluklerin Hesabi
                        If Math.Abs(_Max) <= C(CST).MaxValue And Math.Abs(_Min) <= C(CST).MaxValue Then
                            ' If both ends fit within MaxValue, the tick step takes the old
                            ' MaxValue and MaxValue is scaled by a BinaryResources factor.
                            C(CST).MinValue = C(CST).MaxValue
                            C(CST).MaxValue = C(CST).MaxValue * BinaryResources.GetDouble(1)
                        End If

                        ' This forces the lower end to be zero or negative, so it always lies on
                        ' the left of the axis zero.
                        If _Max > BinaryResources.GetDouble(8) Then
                            _Max = -_Max
                        End If

                        ' Rounds the lower end away from zero to a whole number of steps. With
                        ' step 5, -12 gives -Int(2.4)*5 = -10, which is not -12, so the result is
                        ' -15. An exact -10 stays -10.
                        If -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue <> _Max Then
                            _Max = -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue - C(CST).MinValue
                        Else
                            _Max = -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue
                        End If

                        ' Int floors, so this rounds the upper end up to a step multiple. With
                        ' step 5, 7 becomes 10, and -3 becomes Int(-0.6)*5+5 = 0.
                        If Int(_Min / C(CST).MinValue) * C(CST).MinValue <> _Min Then
                            _Min = Int(_Min / C(CST).MinValue) * C(CST).MinValue + C(CST).MinValue
                        Else
                            _Min = Int(_Min / C(CST).MinValue) * C(CST).MinValue
                        End If


                        ' The step count is (_Min-_Max)/step. For example, -15 to 10 with step 5
                        ' gives 5 steps. While the count exceeds a BinaryResources limit, the step
                        ' and MaxValue are multiplied by a factor and both ends are rounded again.
                        If (_Min - _Max) / (C(CST).MinValue) > BinaryResources.GetDouble(85) Then
                            Do While (_Min - _Max) / (C(CST).MinValue) > BinaryResources.GetDouble(85)
                                C(CST).MinValue = C(CST).MinValue * BinaryResources.GetDouble(11)
                                C(CST).MaxValue = C(CST).MaxValue * BinaryResources.GetDouble(11)

                                If -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue <> _Max Then
                                    _Max = -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue - C(CST).MinValue
                                Else
                                    _Max = -Int(Math.Abs(_Max / C(CST).MinValue)) * C(CST).MinValue
                                End If

                                If Int(_Min / C(CST).MinValue) * C(CST).MinValue <> _Min Then
                                    _Min = Int(_Min / C(CST).MinValue) * C(CST).MinValue + C(CST).MinValue
                                Else
                                    _Min = Int(_Min / C(CST).MinValue) * C(CST).MinValue
                                End If

                            Loop
                        End If

                        ' The upper end goes to Xmax and the lower end to Xmin, in line with the
                        ' reversed roles of _Min and _Max.
                        C(CST).Xmax = _Min
                        C(CST).Xmin = _Max

                        ' Only unit systems 0 and 2 set Offset, Spacing and YLabel. Other systems
                        ' keep the previous values.
                        Select Case J.UnitSystem
                            Case 0
                                C(CST).Offset = BinaryResources.GetDouble(85)
                                C(CST).Spacing = BinaryResources.GetDouble(11)

                                C(CST).YLabel = "UNİTDOFU"
                            Case 2
                                C(CST).Offset = BinaryResources.GetDouble(11)
                                C(CST).Spacing = BinaryResources.GetDouble(17)
                                C(CST).YLabel = ""
                        End Select


                        ' Styling is applied again for each contributing wall. The values are the
                        ' same each time, so later walls only overwrite them.
                        C(CST).FramePen = New Pen(Color.Black)
                        C(CST).FramePen.Width = BinaryResources.GetFloat(0)

                        C(CST).ShowGrid = False

                        C(CST).MinorGridPen = New Pen(Color.DarkGray)
                        C(CST).MinorGridPen.Width = BinaryResources.GetFloat(0)
                        C(CST).ZeroLinePen = New Pen(Color.LightGray)
                        C(CST).ZeroLinePen.Width = BinaryResources.GetFloat(0)

                        C(CST).MajorGridPen = New Pen(Color.LightGray)
                        C(CST).MajorGridPen.Width = BinaryResources.GetFloat(0)

                        C(CST).TickPen = New Pen(Color.DarkGray)
                        C(CST).TickPen.Width = BinaryResources.GetFloat(0)

                        C(CST).SelectedIndex = 3
                        C(CST).IsSelected = True
                        C(CST).PlotWidth = BinaryResources.GetInt(19)

                        C(CST).PlotHeight = BinaryResources.GetInt(21)
                        C(CST).ShowPoints = True

                        C(CST).Enabled = True
                        C(CST).ShowFill = True
                        C(CST).ShowBorder = True

                        C(CST).AutoScale = False

                        C(CST).Visible = False
                        C(CST).AbsoluteLabels = True
                        C(CST).ShowAxisNames = False

                        C(CST).XLabel = Z

                        ' Each axis copies D's vertical scale and limits, so all axes share the
                        ' wall drawing's elevation mapping.
                        C(CST).YScale = ky

                        C(CST).ShowGrid = False
                        C(CST).ReverseXAxis = False

                        C(CST).Ymax = D.Ymax
                        C(CST).Ymin = D.Ymin


                        Try

                            ' zM4 is the pixel column of stage B's first left-surface point on
                            ' wall I. a1 is the pixels available left of StartOX per unit of the
                            ' lower end, and a2 is the pixels to FinX per unit of the upper end.
                            ' For example, StartOX 300, zM4 100 and _Max -50 give a1=4, while FinX
                            ' 500 and _Min 25 give a2=8.
                            Dim zM4 As Integer = F + ((K.Walls(I).Stages(B).LeftSurface(0).X - QW_Origin) * D.XScale)
                            a1 = (StartOX - zM4) / System.Math.Abs(_Max)
                            a2 = System.Math.Abs(FinX - StartOX) / System.Math.Abs(_Min)

                        Catch ex As Exception
                            ' If any lookup or conversion in the Try fails, both ratios fall back
                            ' to the same BinaryResources value.
                            a1 = BinaryResources.GetDouble(85)
                            a2 = BinaryResources.GetDouble(85)
                        End Try

                        ' The smaller ratio is used, so neither side runs past its limit. The
                        ' result is then scaled by another BinaryResources factor.
                        C(CST).XScale = System.Math.Min((a1), (a2)) * BinaryResources.GetDouble(234)

                        ' Type 0 axes are also capped by a3, the magnitude from the RT wall result
                        ' scale.
                        If E(CST) = 0 Then
                            C(CST).XScale = Math.Min(C(CST).XScale, a3)
                        End If

                        array(CST) = True

                    End If
                Next t
                ' The bounds are cleared before the next axis. A newly seeded axis replaces these
                ' values anyway.
                _Max = BinaryResources.GetDouble(8)
                _Min = BinaryResources.GetDouble(8)
            Next CST
        End If


        ' When N is True, O must be supplied with at least one entry per axis. Its horizontal
        ' scales replace the ones computed here.
        If N = True Then
            '' Bu arada Geometriye Göre Axex Boyutlandırılıyor...
            For X = 0 To NalanSayi
                C(X).XScale = O(X).XScale
            Next
        End If

        If UnitConversions.IsCalibrated = True Then
            StartOY = StartOY + BinaryResources.GetInt(1972)
        End If

        ' StartOY is lifted by a fixed BinaryResources amount before the first axis is drawn.
        ' Calibrated mode adds its own shift first.
        StartOY = StartOY - BinaryResources.GetInt(42)

        For X = 0 To NalanSayi
            ' The left end is placed so that the axis zero falls on StartOX. For example, Xmin -15
            ' and XScale 4 with StartOX 300 give 240.
            FinX = StartOX - (System.Math.Abs((C(X).Xmin))) * C(X).XScale

            GraphDrawing2.DrawXAxis(PG, FinX, StartOY, C(X), L, M)
            ' Each later axis is drawn higher up by a fixed pixel gap, so the axes stack upward
            ' above the wall.
            StartOY -= BinaryResources.GetInt(54)
        Next

    End Sub
End Module
