' Computes construction quantities and costs for each excavation stage: earth areas between two
' stage surfaces, rock areas under them, dewatering wells and pumps, and the combined wall and
' non-wall cost of a stage. Calc_Exc_Quantities merges the x coordinates of two stage surfaces,
' samples both surfaces there through SurfaceCalculations.Y_Surface and integrates their height
' difference by trapezoids. It then removes the rock share found by A_Rock, which sums A_SEGMENT
' over every surface segment and rock band. Calculate_DewateringCosts reads water levels from the
' stage list and writes counts, costs and running totals into a CostResult, using totals already
' stored on earlier stages. Calculate_StageCost fills wall 0's PileLayerData first, adds each
' further wall into it, then hands over to the all-wall and non-wall totals.
Partial Module CostReports

    ''' <summary>
    ''' Sb and Sa are indices into Stages. The left side is processed only when Wall_Only is False,
    ''' the right side always, and both sides add into the same two sums. Results come back only
    ''' through the ByRef outputs NonWall_Water_EX, Wall_Water_EX and EX_Additional.
    ''' </summary>
    Public Sub Calc_Exc_Quantities(ByVal Sa As Integer, ByRef Sb As Integer, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Excav As WallAnalysis.RetainingWall,
            ByRef Soil As BoringHelpers.Boring, ByRef NonWall_Water_EX As Double, ByRef Wall_Water_EX As Double, ByRef EX_Additional As Double, ByRef s_out As ProjectInfoHelper.ProjectInfo2, ByVal Wall_Only As Boolean, ByRef GI As CountryLookup.ProjectModel)
        Dim m_Array(), m_Array2(), X3() As Double
        Dim S1 As Double
        Dim Xupper1 As Integer
        ' N_Elements is 1 throughout, so every "+ N_Elements" simply means the next index.
        Const N_Elements As Integer = 1
        Dim i, iii, k As Integer
        Dim N1, N2 As Integer
        Dim sides As Integer
        Dim x11, y11, x12, y12 As Double
        Dim m1 As Double
        Dim x21, y21, x22, y22 As Double
        Dim m2 As Double
        Dim xint, yint As Double
        Dim df As Double
        Dim NonWall_Sum, Wall_Sum As Double

        If Wall_Only = False Then
            N1 = Stages(Sb).LeftSurface.GetUpperBound(0)
            N2 = Stages(Sa).LeftSurface.GetUpperBound(0)
            ' The merged list holds all N1+1 points of stage Sb followed by all N2+1 points of
            ' stage Sa, hence the upper bound N1+N2+1.
            ReDim m_Array(N1 + N2 + N_Elements)
            ReDim m_Array2(N1 + N2 + N_Elements)
            For i = 0 To N1
                m_Array(i) = Stages(Sb).LeftSurface(i).X
            Next
            For i = (N1 + N_Elements) To (N1 + N2 + N_Elements)
                m_Array(i) = Stages(Sa).LeftSurface(i - N1 - N_Elements).X
            Next
            ' sides is the number of intersections found minus one, so the first hit lands at
            ' X3(0) and sides stays -1 when there are none.
            sides = -1
            'I identify the intersection between corresponding stage curve of soil below to the deeper stage (i) with those of the upper stage (k)
            For i = 0 To N1 - N_Elements
                x11 = Stages(Sb).LeftSurface(i).X
                y11 = Stages(Sb).LeftSurface(i).Y
                x12 = Stages(Sb).LeftSurface(i + N_Elements).X
                y12 = Stages(Sb).LeftSurface(i + N_Elements).Y
                m1 = (y12 - y11) / (x12 - x11)
                For k = 0 To N2 - N_Elements
                    x21 = Stages(Sa).LeftSurface(k).X
                    y21 = Stages(Sa).LeftSurface(k).Y
                    x22 = Stages(Sa).LeftSurface(k + N_Elements).X
                    y22 = Stages(Sa).LeftSurface(k + N_Elements).Y
                    m2 = (y22 - y21) / (x22 - x21)
                    ' Segments with equal slopes are skipped, so parallel pieces never reach
                    ' LineSegmentsIntesect.
                    If m2 <> m1 Then
                        If LineSegmentsIntesect(x11, y11, x12, y12, x21, y21, x22, y22, xint, yint) = True Then
                            sides = sides + N_Elements
                            ReDim Preserve X3(sides)
                            X3(sides) = xint
                        End If
                    End If
                Next
            Next
            If sides >= 0 Then
                ' Intersections are appended after index N1+N2+1, starting at N1+N2+2; the X3
                ' index i-(N1+N2)-2 therefore runs from 0 to sides.
                ReDim Preserve m_Array(N1 + N2 + sides + 2)
                For i = N1 + N2 + 2 To N1 + N2 + sides + 2
                    m_Array(i) = X3(i - (N1 + N2) - 2)
                Next
            End If
            ' Exchange sort: any later value smaller than the one at position i is swapped into i,
            ' leaving m_Array ascending so every interval width below is zero or positive.
            Xupper1 = m_Array.GetUpperBound(0)
            For i = 0 To Xupper1
                For k = (i + 1) To Xupper1
                    If m_Array(k) < m_Array(i) Then
                        S1 = m_Array(i)
                        m_Array(i) = m_Array(k)
                        m_Array(k) = S1
                    End If
                Next
            Next
' When a repeated x value is found, the entries after it are shifted left over it, the array is
' shortened by one and scanning restarts at this label with the new upper bound.
DeleteDoubles1:
            Xupper1 = m_Array.GetUpperBound(0)
            For iii = 0 To Xupper1 - N_Elements
                For k = k + N_Elements To Xupper1
                    If m_Array(iii) = m_Array(k) Then
                        For i = k To Xupper1 - N_Elements
                            m_Array(i) = m_Array(i + N_Elements)
                        Next
                        ReDim Preserve m_Array(Xupper1 - N_Elements)
                        GoTo DeleteDoubles1
                    End If
                Next
            Next
            Xupper1 = m_Array.GetUpperBound(0)
            ReDim m_Array2(Xupper1)
            ReDim X3(Xupper1)
            For i = 0 To Xupper1
                ' m_Array2 holds the Sb surface and X3 is reused for the Sa surface, both sampled
                ' at the same sorted x values.
                m_Array2(i) = SurfaceCalculations.Y_Surface(Sb, m_Array(i), Stages(Sb), Excav, GI, False)
                X3(i) = SurfaceCalculations.Y_Surface(Sa, m_Array(i), Stages(Sa), Excav, GI, False)
            Next
            For i = 0 To Xupper1 - N_Elements
                ' Trapezoid of the height difference Sa minus Sb over one interval. Example: x
                ' from 0 to 2 with differences -1 and -3 gives ((-3)+(-1))*2/2 = -4, so 4 is added
                ' to NonWall_Sum; a positive result goes to Wall_Sum instead, and zero falls in
                ' the first branch but adds nothing.
                df = ((X3(i + N_Elements) - m_Array2(i + N_Elements) + X3(i) - m_Array2(i)) * (m_Array(i + N_Elements) - m_Array(i))) / 2
                If df <= 0 Then
                    NonWall_Sum = NonWall_Sum + Math.Abs(df)
                Else
                    Wall_Sum = Wall_Sum + Math.Abs(df)
                End If
            Next
        End If

        ' Same steps as the left side, applied to RightSurface; this part runs even when Wall_Only
        ' is True, so in that case only right-side areas are summed.
        N1 = Stages(Sb).RightSurface.GetUpperBound(0)
        N2 = Stages(Sa).RightSurface.GetUpperBound(0)
        ReDim m_Array(N1 + N2 + N_Elements)
        ReDim m_Array2(N1 + N2 + N_Elements)
        For i = 0 To N1
            m_Array(i) = Stages(Sb).RightSurface(i).X
        Next
        For i = (N1 + N_Elements) To (N1 + N2 + N_Elements)
            m_Array(i) = Stages(Sa).RightSurface(i - N1 - N_Elements).X
        Next
        sides = -1
        'I identify the intersection between corresponding stage curve of soil below to the deeper stage (i) with those of the upper stage (k)
        For i = 0 To N1 - N_Elements
            x11 = Stages(Sb).RightSurface(i).X
            y11 = Stages(Sb).RightSurface(i).Y
            x12 = Stages(Sb).RightSurface(i + N_Elements).X
            y12 = Stages(Sb).RightSurface(i + N_Elements).Y
            m1 = (y12 - y11) / (x12 - x11)
            For k = 0 To N2 - N_Elements
                x21 = Stages(Sa).RightSurface(k).X
                y21 = Stages(Sa).RightSurface(k).Y
                x22 = Stages(Sa).RightSurface(k + N_Elements).X
                y22 = Stages(Sa).RightSurface(k + N_Elements).Y
                m2 = (y22 - y21) / (x22 - x21)
                If m2 <> m1 Then
                    If LineSegmentsIntesect(x11, y11, x12, y12, x21, y21, x22, y22, xint, yint) = True Then
                        sides = sides + N_Elements
                        ReDim Preserve X3(sides)
                        X3(sides) = xint
                    End If
                End If
            Next
        Next
        If sides >= 0 Then
            ReDim Preserve m_Array(N1 + N2 + sides + 2)
            For i = N1 + N2 + 2 To N1 + N2 + sides + 2
                m_Array(i) = X3(i - (N1 + N2) - 2)
            Next
        End If
        Xupper1 = m_Array.GetUpperBound(0)
        For i = 0 To Xupper1
            For k = (i + 1) To Xupper1
                If m_Array(k) < m_Array(i) Then
                    S1 = m_Array(i)
                    m_Array(i) = m_Array(k)
                    m_Array(k) = S1
                End If
            Next
        Next
' A different label name from the left side is needed because labels must be unique within one
' procedure.
DeleteDoubles:
        Xupper1 = m_Array.GetUpperBound(0)
        For iii = 0 To Xupper1 - N_Elements
            For k = k + N_Elements To Xupper1
                If m_Array(iii) = m_Array(k) Then
                    For i = k To Xupper1 - N_Elements
                        m_Array(i) = m_Array(i + N_Elements)
                    Next
                    ReDim Preserve m_Array(Xupper1 - N_Elements)
                    GoTo DeleteDoubles
                End If
            Next
        Next
        Xupper1 = m_Array.GetUpperBound(0)
        ReDim m_Array2(Xupper1)
        ReDim X3(Xupper1)
        For i = 0 To Xupper1
            m_Array2(i) = SurfaceCalculations.Y_Surface(Sb, m_Array(i), Stages(Sb), Excav, GI, False)
            X3(i) = SurfaceCalculations.Y_Surface(Sa, m_Array(i), Stages(Sa), Excav, GI, False)
        Next
        For i = 0 To Xupper1 - N_Elements
            df = ((X3(i + N_Elements) - m_Array2(i + N_Elements) + X3(i) - m_Array2(i)) * (m_Array(i + N_Elements) - m_Array(i))) / 2
            If df <= 0 Then
                NonWall_Sum = NonWall_Sum + Math.Abs(df)
            Else
                Wall_Sum = Wall_Sum + Math.Abs(df)
            End If
        Next

        ' The drop in rock area from stage Sb to stage Sa is clamped at zero, so a larger rock
        ' area at Sa never produces a negative extra.
        Dim A_rock1 As Double = A_Rock(Stages(Sb), Soil, s_out, GI)
        Dim A_rock2 As Double = A_Rock(Stages(Sa), Soil, s_out, GI)
        df = A_rock1 - A_rock2
        df = Math.Max(df, 0)
        EX_Additional = df

        ' The rock share is reported separately in EX_Additional and taken out of the non-wall
        ' total only; the wall total gets no such deduction.
        NonWall_Water_EX = NonWall_Sum - EX_Additional
        Wall_Water_EX = Wall_Sum
    End Sub

    ''' <summary>
    ''' Rock bands come from the boring layers whose soil type, looked up through GI.Sleeves, equals
    ''' the code returned by BinaryResources.GetInt(16). Layers are indexed from 1 to Nlayers, and
    ''' the result is 0 when no layer qualifies.
    ''' </summary>
    Public Function A_Rock(ByVal Stage As StageListHelpers.StageSettings, ByVal Soil As BoringHelpers.Boring, ByRef s_out As ProjectInfoHelper.ProjectInfo2, ByRef GI As CountryLookup.ProjectModel) As Double
        Dim i, j As Integer
        Dim N_Layers As Integer = Soil.Nlayers()
        Dim N_Rock As Integer = -1
        Dim N1, N2 As Integer
        Dim dA As Double
        Dim El_Top(), El_Bot() As Double
        Dim A_Total As Double

        For i = 1 To N_Layers
            If GI.Sleeves(Soil.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                N_Rock = N_Rock + 1
                ReDim Preserve El_Top(N_Rock)
                ReDim Preserve El_Bot(N_Rock)
                ' A band runs from its layer's elevation down to the next layer's elevation. The
                ' last layer has no next one, so its bottom is the lower of s_out.Bottom and its
                ' own top, which gives a zero-thickness band when s_out.Bottom is not lower.
                If i < N_Layers Then
                    El_Top(N_Rock) = Soil.Layers(i).EL
                    El_Bot(N_Rock) = Soil.Layers(i + 1).EL
                Else
                    El_Top(N_Rock) = Soil.Layers(i).EL
                    El_Bot(N_Rock) = Math.Min(s_out.Bottom, Soil.Layers(i).EL)
                End If
            End If
        Next
        If N_Rock >= 0 Then
            N1 = Stage.LeftSurface.GetUpperBound(0)
            N2 = Stage.RightSurface.GetUpperBound(0)
            ' Each band is clipped against every segment of both the left and the right surface of
            ' the stage, and all pieces are summed into one area.
            For i = 0 To N_Rock
                For j = 0 To N1 - 1
                    dA = A_SEGMENT(Stage.LeftSurface(j).X, Stage.LeftSurface(j).Y, Stage.LeftSurface(j + 1).X, Stage.LeftSurface(j + 1).Y, El_Top(i), El_Bot(i))
                    A_Total = A_Total + dA
                Next
                For j = 0 To N2 - 1
                    dA = A_SEGMENT(Stage.RightSurface(j).X, Stage.RightSurface(j).Y, Stage.RightSurface(j + 1).X, Stage.RightSurface(j + 1).Y, El_Top(i), El_Bot(i))
                    A_Total = A_Total + dA
                Next
            Next
        End If
        Return A_Total
    End Function

    ''' <summary>
    ''' Area of the horizontal band between El_Bot and El_Top that lies below the straight segment
    ''' from (x1,y1) to (x2,y2), across x1 to x2. A vertical segment gives 0, a band wholly above
    ''' the segment gives 0, and a band wholly below it gives the full rectangle. The ByRef
    ''' parameters are only read.
    ''' </summary>
    Public Function A_SEGMENT(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef El_Top As Double, ByRef El_Bot As Double) As Double
        Dim xa, xb, m As Double
        Dim A As Double = 0

        If x2 <> x1 Then
            m = (y2 - y1) / (x2 - x1)
            If El_Bot >= Math.Max(y1, y2) Then
                A = 0
            ElseIf El_Top <= Math.Min(y1, y2) Then
                A = (x2 - x1) * (El_Top - El_Bot)
            Else
                ' Partial overlaps split into four cases for a rising segment and four for a
                ' falling one, with xa and xb the x values where the segment reaches a band edge.
                ' Example for (0,0) to (4,4) with El_Top 2 and El_Bot -1: xa = 2, A = 4*(0+1) +
                ' (4+2)*2/2 = 10. If no case matches, or an exception is raised and caught, A
                ' remains 0.
                Try
                    If y2 >= y1 Then
                        If El_Top <= y2 And El_Top > y1 And El_Bot <= y1 Then
                            xa = (El_Top - y1) / m + x1
                            A = (x2 - x1) * (y1 - El_Bot) + (x2 - x1 + (x2 - xa)) * (El_Top - y1) / 2
                        ElseIf El_Top <= y2 And El_Top >= El_Bot And El_Bot <= y2 And El_Bot >= y1 Then
                            xa = (El_Bot - y1) / m + x1
                            xb = (El_Top - y1) / m + x1
                            A = (El_Top - El_Bot) * (x2 - xb + x2 - xa) / 2
                        ElseIf El_Top > y2 And El_Bot <= y1 Then
                            A = (x2 - x1) * (y2 - El_Bot + y1 - El_Bot) / 2
                        ElseIf El_Top > y2 And El_Bot < y2 And El_Bot >= y1 Then
                            xa = (El_Bot - y1) / m + x1
                            A = (x2 - xa) * (y2 - El_Bot) / 2
                        End If
                    ElseIf y1 > y2 Then
                        If El_Bot <= y2 And El_Top <= y1 And El_Top >= y2 Then
                            xa = (El_Top - y1) / m + x1
                            A = (xa - x1 + x2 - x1) * (El_Top - y2) / 2 + (x2 - x1) * (y2 - El_Bot)
                        ElseIf El_Top <= y1 And El_Top >= y2 And El_Bot <= y1 And El_Bot >= y2 Then
                            xa = (El_Bot - y1) / m + x1
                            xb = (El_Top - y1) / m + x1
                            A = (xa - x1 + xb - x1) * (El_Top - El_Bot) / 2
                        ElseIf El_Top >= y1 And El_Bot < y1 And El_Bot >= y2 Then
                            xa = (El_Bot - y1) / m + x1
                            A = (xa - x1) * (y1 - El_Bot) / 2
                        ElseIf El_Top >= y1 And El_Bot <= y2 Then
                            A = (x2 - x1) * (y2 - El_Bot + y1 - El_Bot) / 2
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Clamping keeps every contribution that A_Rock adds up zero or positive.
        Return Math.Max(A, 0)
    End Function

    ''' <summary>
    ''' s_n is the stage being costed and s_P the stage whose water data is the reference, while
    ''' INST and MAT scale installation and material costs. Running totals read Factor106 and
    ''' Factor116 from earlier stages' PileLayerData, so those stages must already hold their
    ''' results.
    ''' </summary>
    Public Sub Calculate_DewateringCosts(ByRef INST As Double, ByRef MAT As Double, ByRef s As WallAnalysis.RetainingWall, ByVal s_n As Integer, ByVal s_P As Integer,
                                         ByRef S_DEWATER_OUT As CostReports.CostResult, ByRef DEWATERING As CostReports.CostInputs,
                                         ByRef Stages As List(Of StageListHelpers.StageSettings), ByVal FirstComputation As Boolean)

        Dim blDifference_R As Boolean = False
        Dim Filt_R As Boolean = False
        Dim Wells_Df_R As Boolean = False
        Dim Filt_Df_R As Boolean = False
        Dim L_L, L_R As Double

        Dim u As Integer
        Dim Wi As Double
        Dim xR, xL, WLDFR, WLDFL As Double
        Dim Well_No As Double
        Dim Filt_R_No As Double

        ' L_R is the distance from the first left-surface point of stage 0 to the wall position
        ' s.X; L_L is the x of the last right-surface point of stage 0 plus the wall width.
        L_R = s.X - Stages(0).LeftSurface(0).X
        u = Stages(0).RightSurface.GetUpperBound(0)
        L_L = Stages(0).RightSurface(u).X + s.WallWidth()
        Dim X_Elevation As Double
        Dim QR_Elevation As Double
        X_Elevation = Stages(s_P).WaterData.Z
        QR_Elevation = Stages(s_P).WaterData.PrimaryValue
        Dim X_Elevation_V As Double
        Dim QR_Elevation_V As Double
        X_Elevation_V = Stages(s_n).WaterData.Z
        QR_Elevation_V = Stages(s_n).WaterData.PrimaryValue
        ' blDifference_R marks that stage s_n's Z water level is below the reference stage's;
        ' Filt_R does the same for PrimaryValue.
        If X_Elevation_V < X_Elevation Then
            blDifference_R = True
        End If
        If QR_Elevation_V < QR_Elevation Then
            Filt_R = True
        End If
        ' Wells_Df_R and Filt_Df_R become True if any stage's left or right water elevation at the
        ' wall, from GetLeftRightWaterElev, lies below the reference Z or PrimaryValue.
        For u = 0 To Stages.Count - 1
            Dim Intake_Elevation, Intake_Elevation_R As Double
            Call Stages(u).GetLeftRightWaterElev(Intake_Elevation, Intake_Elevation_R, s.X)
            If Intake_Elevation < X_Elevation Then Wells_Df_R = True
            If Intake_Elevation_R < QR_Elevation Then Filt_Df_R = True
        Next

        ' On the first computation only the Z-based flags are cleared; the PrimaryValue flags
        ' still stand.
        If FirstComputation = True Then
            blDifference_R = False
            Wells_Df_R = False
        End If
        If DEWATERING.C_WTR.Include_wells = True Then
            ' With user-given wells both counts come from Wells_Nuser, but Filt_R_No stays 0
            ' unless one of the two stage-difference flags is set.
            If DEWATERING.C_WTR.Wells_User = True Then
                Well_No = DEWATERING.C_WTR.Wells_Nuser
                If blDifference_R = True Then
                    Filt_R_No = Well_No
                End If
                If Filt_R = True Then
                    Filt_R_No = Well_No
                End If
            Else
                ' Counts are length times Wi over the square of the well spacing. Example: L_R =
                ' 20, L_L = 30, Wi = 1, Wells_SP = 5 with both flags set gives (20+30)*1/25 = 2
                ' wells. A side contributes only when its flag is set, since xR, xL, WLDFR and
                ' WLDFL start at 0, and counts may be fractional.
                Wi = 1
                If DEWATERING.Use_Length = True Then
                    Wi = DEWATERING.Exc_PER
                End If
                If blDifference_R = True Then xR = L_R
                If Filt_R = True Then xL = L_L
                Filt_R_No = (xR + xL) * Wi / (DEWATERING.C_WTR.Wells_SP ^ 2)
                If Wells_Df_R = True Then WLDFR = L_R
                If Filt_Df_R = True Then WLDFL = L_L
                Well_No = (WLDFR + WLDFL) * Wi / (DEWATERING.C_WTR.Wells_SP ^ 2)
            End If
        End If

        ' Well costs scale the well count by Wells_ST_D, then by the material or installation
        ' factor and the matching unit rate.
        Dim WLD_D As Double = Well_No * DEWATERING.C_WTR.Wells_ST_D
        Dim WELLSEX As Double = MAT * WLD_D * DEWATERING.C_WTR.Wells_MAT
        Dim WELLSIN As Double = INST * WLD_D * DEWATERING.C_WTR.Wells_INST
        Dim Pump_N As Double
        Dim Pump_No As Integer
        Dim Pump_Nr As Double
        If DEWATERING.C_WTR.Include_Pumps = True Then
            If DEWATERING.C_WTR.Pumps_User = True Then
                Pump_N = DEWATERING.C_WTR.Pumps_Nuser
                If blDifference_R = True Then
                    Pump_Nr = Pump_N
                End If
                If Filt_R = True Then
                    Pump_Nr = Pump_N
                End If
            Else
                ' A computed pump count is the well count divided by wells per pump, at least 1
                ' when there are wells, and rounded up when fractional. Example: 5 wells at 2 per
                ' pump gives 2.5; CInt gives 2, which differs, so Int(3.5) = 3 pumps. Zero wells
                ' leave 0 pumps.
                Pump_N = Well_No / DEWATERING.C_WTR.Pumps_Nwell
                If Well_No > 0 Then
                    Pump_N = Math.Max(Pump_N, 1)
                    Pump_No = CInt(Pump_N)
                    If Pump_No <> Pump_N Then
                        Pump_N = Int(Pump_N + 1)
                    End If
                End If
                Pump_Nr = Filt_R_No / DEWATERING.C_WTR.Pumps_Nwell
                If Filt_R_No > 0 Then
                    Pump_Nr = Math.Max(Pump_Nr, 1)
                    Pump_No = CInt(Pump_Nr)
                    If Pump_No <> Pump_Nr Then
                        Pump_Nr = Int(Pump_Nr + 1)
                    End If
                End If
            End If
        End If

        Dim t As Double
        ' Total_Time is spread evenly over Stages.Count - 1 stages. A TimeType matching no case
        ' leaves t at 0, which makes the pump installation cost 0.
        Select Case DEWATERING.TimeType
            Case bi.t_type.Per_Stage
                t = DEWATERING.TimePerStage
            Case bi.t_type.Total_Time
                t = DEWATERING.TimeTotal / (Stages.Count - 1)
            Case bi.t_type.As_Stage
                t = Stages(s_n).Stage_Duration
        End Select

        Dim PMP_INST As Double
        ' No pump installation cost is charged for the reference stage itself.
        If s_n = s_P Then
            PMP_INST = 0
        Else
            PMP_INST = t * Pump_Nr * INST * DEWATERING.C_WTR.Pumps_INST
        End If

        ' Factor115, Factor114, Factor116, Factor117, Factor105 and Factor106 are zeroed first;
        ' Factor117, Factor105 and Factor106 stay 0 unless the stage branches below set them.
        S_DEWATER_OUT.Factor107 = t
        S_DEWATER_OUT.Factor115 = 0
        S_DEWATER_OUT.Factor114 = 0
        S_DEWATER_OUT.Factor116 = 0
        S_DEWATER_OUT.Factor117 = 0

        S_DEWATER_OUT.Factor105 = 0
        S_DEWATER_OUT.Factor106 = 0

        S_DEWATER_OUT.Factor113 = WLD_D

        S_DEWATER_OUT.Factor111 = Pump_N
        S_DEWATER_OUT.Factor112 = Pump_Nr
        S_DEWATER_OUT.Factor109 = Well_No
        S_DEWATER_OUT.Factor110 = Filt_R_No

        S_DEWATER_OUT.Factor115 = WELLSIN
        S_DEWATER_OUT.Factor114 = WELLSEX
        S_DEWATER_OUT.Factor116 = PMP_INST

        ' For stage 0 the stage total Factor105 is well installation plus well material plus pump
        ' installation, and the running total Factor106 starts at the same value.
        If s_n = 0 Then
            S_DEWATER_OUT.Factor105 = S_DEWATER_OUT.Factor115 + S_DEWATER_OUT.Factor114 + S_DEWATER_OUT.Factor116
            S_DEWATER_OUT.Factor106 = S_DEWATER_OUT.Factor105
        End If
        ' Later stages add their pump installation cost to stage s_n - 1's Factor106, so that
        ' stage must already be computed; Factor117 accumulates Factor116 read from earlier
        ' stages' PileLayerData plus the current value.
        If s_n > 0 Then
            Dim ACTIVITY_CUM, blROM As Double
            ACTIVITY_CUM = Stages(0).PileLayerData.Factor106
            blROM = Stages(0).PileLayerData.Factor116
            For u = 0 To s_n - 1
                blROM = blROM + Stages(u).PileLayerData.Factor116
            Next
            S_DEWATER_OUT.Factor117 = blROM + S_DEWATER_OUT.Factor116
            S_DEWATER_OUT.Factor106 = Stages(s_n - 1).PileLayerData.Factor106 + S_DEWATER_OUT.Factor116
            S_DEWATER_OUT.Factor105 = S_DEWATER_OUT.Factor115 + S_DEWATER_OUT.Factor114 + S_DEWATER_OUT.Factor116
        End If

    End Sub

    ''' <summary>
    ''' Fills the PileLayerData of Stages(Sa) and of every wall for stage Sa, then passes the merged
    ''' data on. INST and MAT from COST_SetInstallationMaterialFactors are shared by every wall and
    ''' by the non-wall step.
    ''' </summary>
    Public Sub Calculate_StageCost(ByVal Sa As Integer, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Supports As List(Of SoilReinforcement.Support), ByRef Prof As FlowBoundaryHelpers.FlowSettings, ByRef Soil As BoringHelpers.Boring, ByRef S_Wall_Props As CostReports.CostInputs, ByRef s_out As ProjectInfoHelper.ProjectInfo2, ByRef EXTRAINF As SummaryTableBuilder.DesignSection, ByRef Wall_Block As Boolean, ByRef NonWall_Water As Double, ByRef GI As CountryLookup.ProjectModel, ByRef STRUT_N As List(Of StrutFunctions.StrutSection), ByRef ANCHOR_N As Calculations.Tieback())
        'Calculation Costs of all i stages
        Dim j As Integer
        Dim N_Stages As Integer
        Dim INST, MAT As Double
        Dim Excav_Elev, Excav_Elev_W As Double

        'Initiate Cost Data
        Call COST_SetInstallationMaterialFactors(S_Wall_Props, INST, MAT)
        N_Stages = Stages.Count - 1
        Dim Wsection As WallDesign.Wall

        ' Excav_Elev is the greatest value of the base wall's top minus the excavation level over
        ' stages 0 to Sa. Example: top 10 with levels 8 and 5 gives 2 then 5, so 5 is kept.
        For j = 0 To Sa
            Excav_Elev = Math.Max(Excav_Elev, EXTRAINF.Walls(0).MyWall.Top - EXTRAINF.Walls(0).Stages(j).GetExcavationLevel())
        Next
        If EXTRAINF.BaseWallIsActive(0, Sa) Then
            Wsection = EXTRAINF.GetWallSection(0, GI)
            Call Calculate_Wall_Quantities(Wsection, Stages(Sa).PileLayerData, S_Wall_Props, Soil, S_Wall_Props.Use_Length, s_out, Excav_Elev, EXTRAINF.Walls(0).TieRods, EXTRAINF.Walls(0).MyWall.L, False, Wall_Block, NonWall_Water, EXTRAINF.Walls(0).MyWall, GI)
            ' Local copies of INST and MAT go to CostCalc_Wall, so nothing it does to its first
            ' two arguments can reach the values used for later walls.
            Dim K_tstX, K_Bar_tstX As Double
            K_tstX = INST
            K_Bar_tstX = MAT
            Wsection = EXTRAINF.GetWallSection(0, GI)
            Call CostCalc_Wall(K_tstX, K_Bar_tstX, Wsection, S_Wall_Props, Stages(Sa).PileLayerData, Stages, Sa, Soil, s_out, EXTRAINF.Walls(0).TieRods, False, Wall_Block, NonWall_Water, EXTRAINF.Walls(0).Settings, EXTRAINF.Walls(0).MyWall.L, EXTRAINF.Walls(0).MyWall, GI)
        End If

        Dim wi As Integer
        If EXTRAINF.GetNumberOfWalls() > 0 Then
            ' Each further wall is costed into its own PileLayerData and then added into wall 0's,
            ' quantities before the cost call and stage cost after it. The order matters because
            ' wall 0 ends up holding the sum for all walls.
            For wi = 1 To EXTRAINF.GetNumberOfWalls()
                For j = 0 To Sa
                    Excav_Elev_W = Math.Max(Excav_Elev_W, EXTRAINF.Walls(1).MyWall.Top - EXTRAINF.Walls(wi).Settings.RES.EL(EXTRAINF.Walls(wi).Settings.RES.bb(j)))
                Next
                If EXTRAINF.BaseWallIsActive(1, Sa) Then
                    Wsection = EXTRAINF.GetWallSection(wi, GI)
                    Call Calculate_Wall_Quantities(Wsection, EXTRAINF.Walls(wi).Stages(Sa).PileLayerData, S_Wall_Props, Soil, S_Wall_Props.Use_Length, s_out, Excav_Elev_W, EXTRAINF.Walls(1).TieRods, EXTRAINF.Walls(1).MyWall.L, False, Wall_Block, NonWall_Water, EXTRAINF.Walls(wi).MyWall, GI)
                End If
                Call COST_Add_WallQuantities(EXTRAINF.Walls(0).Stages(Sa).PileLayerData, EXTRAINF.Walls(wi).Stages(Sa).PileLayerData)
                Dim K_tstX, K_Bar_tstX As Double
                K_tstX = INST
                K_Bar_tstX = MAT

                Wsection = EXTRAINF.GetWallSection(wi, GI)
                Call CostCalc_Wall(K_tstX, K_Bar_tstX, Wsection, S_Wall_Props, EXTRAINF.Walls(wi).Stages(Sa).PileLayerData, EXTRAINF.Walls(wi).Stages, Sa, Soil, s_out, EXTRAINF.Walls(1).TieRods, False, Wall_Block, NonWall_Water, EXTRAINF.Walls(wi).Settings, EXTRAINF.Walls(wi).MyWall.L, EXTRAINF.Walls(wi).MyWall, GI)
                Call COST_Add_WallStageCost(EXTRAINF.Walls(0).Stages(Sa).PileLayerData, EXTRAINF.Walls(wi).Stages(Sa).PileLayerData)
            Next
        End If
        ' Runs only after every wall is merged into wall 0's data; the non-wall costs and the
        ' stage total follow last.
        Call Cost_AddAllWallElements(EXTRAINF, Sa, S_Wall_Props, EXTRAINF.Walls(0).Stages(Sa).PileLayerData, INST, MAT, Soil, s_out, Wall_Block, NonWall_Water, GI)

        Call Calculate_NonWallStagesCostAndAddTotal(Sa, Stages, Supports, Prof, Soil, S_Wall_Props, s_out, EXTRAINF, Wall_Block, NonWall_Water, GI, INST, MAT, STRUT_N, ANCHOR_N)

    End Sub

End Module
