Partial Friend Module SptAnalysis

    Partial Public Class BoringRecord

        ' Hammer type properties
        Public HammerType As Integer = 0

        Public Sub DrawSPTgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef AddYtittle As Integer)
            ' Any drawing error jumps to L0 and leaves the graph unfinished without notice.
            On Error GoTo L0

            Dim MaxSPTvalue As Integer
            Dim SX() As Double
            Dim SY() As Double
            Dim UpperBound As Integer


            MaxSPTvalue = MaxSPT()
            ' Rounds up to the next multiple of 10 strictly above the maximum. Example: 27 and 30
            ' give 30 and 40, and an all-zero record gives 10.
            MaxSPTvalue = Int(MaxSPTvalue / 10) * 10 + 10

            Dim MyGSS As GraphDrawing2.GraphSettings

            MyGSS.Xmax = MaxSPTvalue
            MyGSS.Xmin = 0
            MyGSS.MinValue = 10
            MyGSS.MaxValue = 5
            MyGSS.FramePen = New Pen(System.Drawing.Color.Black)
            MyGSS.FramePen.Width = 1
            MyGSS.ShowGrid = False
            MyGSS.MinorGridPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.MinorGridPen.Width = 1

            MyGSS.ZeroLinePen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.ZeroLinePen.Width = 1
            MyGSS.MajorGridPen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.MajorGridPen.Width = 1

            MyGSS.TickPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.TickPen.Width = 1

            MyGSS.SelectedIndex = 3
            MyGSS.ShowLegend = True

            MyGSS.PlotWidth = 8
            MyGSS.PlotHeight = 10

            MyGSS.ShowPoints = True
            MyGSS.Enabled = True

            MyGSS.ShowFill = True
            MyGSS.ShowBorder = True
            MyGSS.AutoScale = False
            MyGSS.Visible = False
            MyGSS.AbsoluteLabels = True
            MyGSS.ShowAxisNames = False

            MyGSS.DrawCurve = True

            If MyInfo.UnitSystem = 1 Then
                MyGSS.XLabel = "SPT N/ft"
            Else
                MyGSS.XLabel = "SPT N/30cm"
            End If


            MyGSS.YScale = SCLy

            MyGSS.ShowGrid = False

            MyGSS.ReverseXAxis = False


            MyGSS.Ymax = MyGS.Ymax
            MyGSS.Ymin = MyGS.Ymin

            MyGSS.HasCustomPosition = True

            Dim Xtemp As Integer = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100
            ' The width is used only to set the axis scale; the caller receives 100 back.
            MyWidth = Math.Max(70, 0.25 * ((DS.Anchors3(0).X() - DS.ProjectInfo.Left) * MyGS.XScale - 100))
            Dim Yorigin As Integer = Yo + (MyInfo.Top - Ymax) * SCLy
            MyGSS.CustomPosition.X = Xtemp
            MyGSS.CustomPosition.Y = Yorigin

            MyGSS.XScale = MyWidth / (MyGSS.Xmax - MyGSS.Xmin)

            DrawXAxis(g, Xtemp, Yorigin - 40 - AddYtittle, MyGSS, MyFontTitle, MyFont)
            MyWidth = 100

            UpperBound = Me.Points.GetUpperBound(0)
            ReDim SX(UpperBound)
            ReDim SY(UpperBound)

            For i = 0 To UpperBound

                ' Depth is turned into a plot ordinate measured down from Ymax.
                SY(i) = Ymax - Me.Points(i).Z
                SX(i) = Me.Points(i).SPT
            Next

            Draw_NewSingleArrayGraph(g, SX, SY, 1, MyGSS, DrawResultsSettings(35), MyGSS.XScale, Xtemp, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MyGSS, 2, MyFont)
L0:
        End Sub

        Public Sub DrawRQDgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef AddYtittle As Integer)
            On Error GoTo L0

            Dim MaxSPTvalue As Integer = 100
            Dim SX() As Double
            Dim SY() As Double
            Dim UpperBound As Integer


            ' The RQD axis is fixed at 0 to 110.
            MaxSPTvalue = Int(MaxSPTvalue / 10) * 10 + 10


            Dim MyGSS As GraphDrawing2.GraphSettings

            MyGSS.Xmax = MaxSPTvalue
            MyGSS.Xmin = 0
            MyGSS.MinValue = 25
            MyGSS.MaxValue = 5
            MyGSS.FramePen = New Pen(System.Drawing.Color.Black)
            MyGSS.FramePen.Width = 1
            MyGSS.ShowGrid = False
            MyGSS.MinorGridPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.MinorGridPen.Width = 1

            MyGSS.ZeroLinePen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.ZeroLinePen.Width = 1
            MyGSS.MajorGridPen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.MajorGridPen.Width = 1

            MyGSS.TickPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.TickPen.Width = 1

            MyGSS.SelectedIndex = 3
            MyGSS.ShowLegend = True

            MyGSS.PlotWidth = 8
            MyGSS.PlotHeight = 10

            MyGSS.ShowPoints = True
            MyGSS.Enabled = True

            MyGSS.ShowFill = True
            MyGSS.ShowBorder = True
            MyGSS.AutoScale = False
            MyGSS.Visible = False
            MyGSS.AbsoluteLabels = True
            MyGSS.ShowAxisNames = False

            MyGSS.DrawCurve = True

            MyGSS.XLabel = "RQD (%)"

            MyGSS.YScale = SCLy

            MyGSS.ShowGrid = False

            MyGSS.ReverseXAxis = False
            MyGSS.Ymax = MyGS.Ymax
            MyGSS.Ymin = MyGS.Ymin

            MyGSS.HasCustomPosition = True

            Dim Xtemp As Integer = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100
            MyWidth = Math.Max(70, 0.25 * ((DS.Anchors3(0).X() - DS.ProjectInfo.Left) * MyGS.XScale - 100))
            Dim Yorigin As Integer = Yo + (MyInfo.Top - Ymax) * SCLy
            MyGSS.CustomPosition.X = Xtemp
            MyGSS.CustomPosition.Y = Yorigin

            MyGSS.XScale = MyWidth / (MyGSS.Xmax - MyGSS.Xmin)

            ' This axis sits 80 pixels above the origin, against 40 for the SPT axis, so the two
            ' graphs' axes stack.
            DrawXAxis(g, Xtemp, Yorigin - 80 - AddYtittle, MyGSS, MyFontTitle, MyFont)

            MyWidth = 100


            UpperBound = -1
            For i = 0 To Me.Points.GetUpperBound(0)

                ' Only points with RQD above zero are plotted. If none qualify, SX and SY are
                ' Nothing when passed on.
                If Points(i).RQD > 0 Then
                    UpperBound += 1
                    ReDim Preserve SX(UpperBound)
                    ReDim Preserve SY(UpperBound)
                    SY(UpperBound) = Ymax - Me.Points(i).Z
                    SX(UpperBound) = Me.Points(i).RQD
                End If
            Next

            Draw_NewSingleArrayGraph(g, SX, SY, 1, MyGSS, DrawResultsSettings(43), MyGSS.XScale, Xtemp, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MyGSS, 2, MyFont)
L0:
        End Sub

        ''' <summary>
        ''' The first line holds record names in columns 1 and beyond; column 0 is ignored. New
        ''' records are appended after any existing ones in SPR. Each later line gives depth in
        ''' column 0 and one N per record, with "-" meaning no value. Example: header "Depth, B1,
        ''' B2" and row "5, 12, -" add Z=5 N=12 to B1 only.
        ''' </summary>
        Public Sub ImportFromTabFile(ByRef nFile As Integer, ByRef FName As String, ByRef SPR() As BoringRecord)
            Dim A() As String
            Dim n As Integer
            Dim eee As Integer
            Dim iRADD As Integer
            Dim iadd As Integer
            Dim iou As Integer
            Dim j As Integer

            FileClose(nFile)
            'open file and continue here
            On Error GoTo L0
            FileOpen(nFile, FName, OpenMode.Input)
            n = -1
            iou = -1
            If SPR IsNot Nothing Then iou = SPR.GetUpperBound(0)
            Do While EOF(nFile) = False

                A = LineInput(nFile).Split(vbTab)
                If n = -1 Then 'read ID line
                    eee = A.Count - 1
                    ReDim Preserve SPR(eee + iou)
                    For j = 1 To eee
                        iadd = j + iou
                        SPR(iadd) = New BoringRecord
                        SPR(iadd).Name = A(j)
                        SPR(iadd).nEfficiency = 70
                        SPR(iadd).MyDate = Today
                        SPR(iadd).Points = Nothing
                    Next

                Else
                    For j = 1 To eee
                        iadd = j + iou
                        If A(j) <> "-" Then
                            iRADD = -1
                            If SPR(iadd).Points IsNot Nothing Then
                                iRADD = SPR(iadd).Points.GetUpperBound(0)
                            End If
                            iRADD += 1
                            ReDim Preserve SPR(iadd).Points(iRADD)
                            ' Points are appended in file order, so the file should list depths
                            ' ascending for the nearest-point lookups. Every row needs as many
                            ' columns as the header.
                            SPR(iadd).Points(iRADD).Z = CDbl(A(0))
                            SPR(iadd).Points(iRADD).SPT = CDbl(A(j))

                        End If
                    Next

                End If
                n += 1
            Loop

' Any error lands here: the file is closed and records read so far are kept.
L0:
            FileClose(nFile)
        End Sub

        Public Shared Function SetFrictionAtElevationSPT(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef EQ_TYPE1 As Integer, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef N60 As Double, ByRef nn1 As Double, ByRef N60_NoDepthCorr As Double, ByRef AnalysisMethodTYP As Integer, Optional ByRef nEfficiency As Double = 70) As Double
            Dim FR As Double = MySL.FrictionAngle
            N60 = nn1

            Dim EQ_TYPE As Integer = EQ_TYPE1
            ' In method 7, a type 4 soil with zero cohesion has EQ_TYPE set to 7 when a method was
            ' chosen. No case handles 7, so the soil's own FR stays, subject only to the mudstone
            ' and user-factor steps below.
            If AnalysisMethodTYP = 7 Then
                If MySL.SoilType = 4 AndAlso MySL.Cohesion = 0 Then
                    If EQ_TYPE > 0 Then
                        EQ_TYPE = 7
                    End If
                End If
            End If
            ' Energy-normalised N with no depth correction. Example: N=20 at 70% efficiency gives
            ' 20 * 70 / 60 = 23.33.
            N60_NoDepthCorr = nn1 * nEfficiency / 60

            ' Types 1 and 5 skip the SPT friction estimate. Only a type 5 mudstone gets a value,
            ' from the table in the ElseIf branch. A stress of zero or below leaves FR unchanged,
            ' including the user factor.
            If MySL.SoilType <> 1 And MySL.SoilType <> 5 Then
                MyXL.Add_SimpleEqual("N", "SPT", Math.Round(nn1, 3), " at depth " & CStr(Math.Round(MyDepth1, 3)) & MOD_3D_Project.GeneralInfo.UnitL)
                If MySVE > 0 Then

                    Select Case EQ_TYPE
                        Case 1
                            Dim Temp2 As Double = 100

                            ' The reference value 100 is used directly in unit system 2 and scaled
                            ' by the UnitConvert stress ratio for any other system.
                            If MyI.UnitSystem <> 2 Then
                                Temp2 = Temp2 * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                            End If

                            Dim N60corr As Double = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp2, MyXL)

                            FR = EstimateFrictionFromSPT(N60corr, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad)


                        Case 2
                            FR = MODsoils.EstimateFrictionFromSPT_Ftc(nn1, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad, MyXL)

                        Case 3
                            Dim Temp1_Energy_ratio_outPercent As Double = 100
                            Dim N60corr As Double
                            N60corr = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp1_Energy_ratio_outPercent, MyXL)
                            FR = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N60corr, IsRad, MyXL)
                        Case 4 'estimate strength from grain size and angulirity
                            FR = MODsoils.Soil_EST_FR_Sand_Nspt(nn1)
                            ' Type 2 soils take 85% of the sand angle. The table gives degrees,
                            ' converted only when radians are requested.
                            If MySL.SoilType = 2 Then
                                FR *= 0.85
                            End If
                            If IsRad Then
                                FR = FR * (Math.PI / 180)
                            Else


                            End If
                        Case 5
                            Dim FR1 = MODsoils.Soil_EST_FR_Sand_Nspt(nn1)
                            If MySL.SoilType = 2 Then
                                FR1 *= 0.85
                            End If
                            If IsRad Then
                                FR1 = FR1 * (Math.PI / 180)
                            End If

                            Dim Temp1_Energy_ratio_outPercent As Double = 100
                            Dim N60corr As Double = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp1_Energy_ratio_outPercent, MyXL)
                            Dim FR2 As Double = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N60corr, IsRad, MyXL)

                            ' Weighted blend of the two estimates. Example: FR1=30 and FR2=35 give
                            ' 30 + 0.4 * 5 = 32.
                            Dim weight As Double = 0.4 'depending on weight put 0 for 100% min value, 1 for 100% max value of 2 params
                            FR = Math.Min(FR2, FR1) + weight * Math.Abs(FR2 - FR1)
                        Case 6
                            ' This routine takes the inverse flag, so True here means degrees.
                            FR = MODsoils.Estimate_IGM_FrictionAngle_FHWA_1999(N60_NoDepthCorr, MySVE, MOD_3D_Project.Project3D.GeneralInfo, Not IsRad)
                        Case Else

                    End Select


                    ' Mudstone is matched case-insensitively in the name or description. The table
                    ' maps N 0, 50, 100, 150 and 10000 to 15, 17.5, 22, 25 and 25 degrees, so the
                    ' angle is flat at 25 beyond N=150. The table result replaces the method
                    ' estimate before the user factor is applied.
                    If (MySL.SoilType = 4 Or MySL.SoilType = 5) AndAlso (MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone")) Then
                        Dim SPTx() As Double = {0, 50, 100, 150, 10000}
                        Dim Fx() As Double = {15, 17.5, 22, 25, 25}

                        Dim FRnew As Double
                        If Find_VALatX(SPTx, Fx, nn1, FRnew, 0) Then
                            FR = FRnew
                            If IsRad Then
                                FR = ToRadians(FR)
                            End If
                        End If

                    End If


                    ' align friction based on user:
                    If tempUserCode.Cases(0).F_Fr = 1 Then
                        'do nothing 
                    ElseIf tempUserCode.Cases(0).F_Fr > 0 Then
                        Dim FT As Double = FR
                        Dim convert_DEGRAD As Double = 1
                        If Not IsRad Then
                            FT = FR * Math.PI / 180
                            convert_DEGRAD = 180 / Math.PI
                        End If

                        ' The user factor divides tan(phi). Example: 30 degrees with F_Fr 1.25
                        ' gives atan(0.577 / 1.25), about 24.8 degrees. A factor of 1 or below
                        ' zero leaves FR as is.
                        FR = Math.Atan(Math.Tan(FT) / tempUserCode.Cases(0).F_Fr) * convert_DEGRAD

                    End If
                End If
            ElseIf MySL.SoilType = 5 AndAlso (MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone")) Then
                Dim SPTx() As Double = {0, 50, 100, 150, 10000}
                Dim Fx() As Double = {15, 17.5, 22, 25, 25}

                Dim FRnew As Double
                If Find_VALatX(SPTx, Fx, nn1, FRnew, 0) Then
                    FR = FRnew
                    If IsRad Then
                        FR = ToRadians(FR)
                    End If
                End If

            End If



            Return FR
        End Function

    End Class

End Module
