' Computes and reports seismic earth-pressure inputs for a retaining-wall analysis. Draw_SeismicP
' prints a per-stage table of seismic settings. R_SeismicFromDallow and the two Ax_From..._DxAllow
' functions turn an allowed wall displacement into a clamped factor or a design acceleration, and
' pass the peak acceleration and velocity back through ByRef arguments. CALC_EQ_Wood picks the
' impervious or pervious Wood routine from the stage's EQ_kFlag. Each routine writes a rectangular
' pressure block into the solver's EarthquakeAc/EarthquakeAd arrays for stage MyN, stores top and
' bottom values on the stage and, if asked, records the derivation through MyXML.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator
        ''' <summary>
        ''' Builds a string table with one column per setting and one row per stage, then hands it
        ''' to DrawTableP and moves MyYo down by the height it reports. MyFontSize is passed
        ''' straight to DrawTableP.
        ''' </summary>
        Public Shared Sub Draw_SeismicP(ByRef target As PrintPageEventArgs, ByRef MyFontSize As Integer,
                     ByVal MyWidth As Integer, ByVal MyHeight As Integer,
                     ByRef ST As List(Of StageListHelpers.StageSettings),
                     ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            Dim DrawLine As Boolean
            Dim MethodS As String
            Dim BBstr(,) As String
            Dim BBcont As Integer
            Dim bb As Integer
            Dim MyHead As String
            Dim NS As Integer
            ' NS is the last stage index, so an empty stage list gives -1 and the table keeps only
            ' its two header rows.
            NS = ST.Count - 1

            ' The first index is the column (0 to 6) and the second is the row: row 0 holds
            ' titles, row 1 holds units, and stage bb goes in row bb + 2.
            ReDim BBstr(6, NS + 2)
            MyHead = "Seismic Assuptions for Stages "

            BBstr(0, 0) = "Stage"
            BBstr(1, 0) = "Seismic g"
            BBstr(2, 0) = "Method"
            BBstr(3, 0) = "aX"
            BBstr(4, 0) = "aY"
            BBstr(5, 0) = "beta"
            BBstr(6, 0) = "Building Code Used"

            BBcont = 1
            BBstr(0, BBcont) = "Number"
            BBstr(1, BBcont) = "Used"
            BBstr(2, BBcont) = "Used"
            BBstr(3, BBcont) = "(g)"
            BBstr(4, BBcont) = "(g)"
            BBstr(5, BBcont) = "(-)"
            BBstr(6, BBcont) = "(Name)"

            ' Stage numbers are printed from zero, matching their index in ST.
            For bb = 0 To NS
                BBcont = bb + 2
                BBstr(0, BBcont) = CStr(bb)

                'stage number

                If ST(bb).EQ_Use Then
                    BBstr(1, BBcont) = "YES"
                Else
                    BBstr(1, BBcont) = "NO"
                End If

                ' A method value outside the four listed cases assigns nothing here, so the label
                ' left in MethodS by the previous stage (or Nothing for the first stage) is
                ' written.
                Select Case ST(bb).EQ_Method
                    Case EQ_MethodEnum.Semi_Rigid_Wall_Method_with_B
                        MethodS = "Semi-rigid wall with B"
                    Case EQ_MethodEnum.Richards_Shi_Method
                        MethodS = "Richards-Shi 1994"
                    Case EQ_MethodEnum.Code_Method
                        MethodS = "Building Code"
                    Case EQ_MethodEnum.User_Specified
                        MethodS = "User Specified"
                    Case Else
                End Select
                BBstr(2, BBcont) = MethodS


                ' Accelerations and beta are rounded to four decimals for display only; ST itself
                ' is not changed.
                BBstr(3, BBcont) = CStr(Math.Round(ST(bb).EQ_ax, 4))
                BBstr(4, BBcont) = CStr(Math.Round(ST(bb).EQ_ay, 4))
                BBstr(5, BBcont) = CStr(Math.Round(ST(bb).EQ_B, 4))

                ' The code name is filled in only when EQ_Method equals 2, and the code index maps
                ' 0 to 4 to the labels below; every other method shows "N/A".
                If ST(bb).EQ_Method = 2 Then
                    Select Case ST(bb).EQ_CodeIndex
                        Case 0
                            MethodS = "California"
                        Case 1
                            MethodS = "Massachussetts"
                        Case 2
                            MethodS = "New York City"
                        Case 3
                            MethodS = "IBC 2004"
                        Case 4
                            MethodS = "AASHTO 2004"
                        Case Else
                    End Select
                Else
                    MethodS = "N/A"
                End If
                BBstr(6, BBcont) = MethodS
            Next bb
            DrawLine = True

            ' Draws table rows 0 through the last row with lines on, and MyYo is ByRef so the
            ' caller's next drawing starts below the table.
            MyYo += DrawTableP(target, DrawLine, 0, BBstr.GetUpperBound(1), 1,
                                 MyXo, MyYo, BBstr, True, MyHead, MyFontSize)
        End Sub

        ''' <summary>
        ''' Returns a factor clamped to the range 1 to 2. Example with MyU = 2 (unit ratio 1), MyIMP
        ''' = S = St = 1 and aBase = 0.25: Dallow = 5 gives 5*10/25 - 1 = 1, and Dallow = 10 gives
        ''' 3, which is clamped to 2.
        ''' </summary>
        Public Shared Function R_SeismicFromDallow(ByRef Dallow As Double, ByRef S As Double, ByRef aBase As Double,
                ByRef MyU As Integer, ByRef St As Double, ByRef MyIMP As Double)

            Dim results As Double

            results = 1.0#

            Try
                ' Dallow is first scaled by the ratio of displacement factors for unit set MyU - 1
                ' and unit set 1; the 10 and 100 factors fix the scale of the result.
                results = Dallow * (UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx) * 10.0# /
                   (MyIMP * S * St * aBase * 100.0#) - 1.0#

            Catch ex As Exception
                ' If the calculation throws, for example on a bad UnitConvert index, the lowest
                ' factor of 1 is used.
                results = 1.0#
            End Try

            results = Math.Max(results, 1.0#)
            results = Math.Min(results, 2.0#)

            Return results
        End Function

        ''' <summary>
        ''' Returns a design acceleration in g from an allowed displacement and outputs the peak
        ''' ground acceleration and velocity in user units through Amax and Vmax. R is accepted but
        ''' does not enter the calculation.
        ''' </summary>
        Public Shared Function Ax_FromEC8_DxAllow(ByRef DXallow As Double, ByRef S As Double, ByRef R As Double, ByRef I As Double, ByRef Abase As Double,
                                            ByRef VmaxByAmax As Double, ByRef Amax As Double, ByRef Vmax As Double, ByRef MyU As Integer, ByRef St As Double) As Double

            Dim DRext As Double
            Dim Atemp As Double
            Dim VmaxTemp As Double
            Dim Dx As Double

            Try
                Dx = DXallow
                ' The allowed displacement is converted to the reference unit set and then to
                ' metres, so it matches the m/s² acceleration built below.
                Dx *= (UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx)
                Dx *= 0.01 'cm -> m

                Dim g As Double = 9.807
                ' Peak ground acceleration in m/s² is the product of the site, soil, importance
                ' and base factors, multiplied by g.
                Atemp = St * S * I * g * Abase
                VmaxTemp = Atemp * VmaxByAmax

                ' Computes the fourth root of 0.087·V²·A³/D. Example: A = 2.45 m/s², V = 0.245 m/s
                ' and D = 0.05 m give about 1.113 m/s², and dividing by g below gives about 0.1135
                ' g.
                DRext = ((0.087 * Math.Pow(VmaxTemp, 2.0) * Math.Pow(Atemp, 3.0)) / Dx) ^ 0.25

                DRext = DRext * (1.0 / g)

                ' The outputs are converted back into user length units only after DRext has used
                ' the SI values.
                Atemp *= UnitConvert(1).L / UnitConvert(MyU - 1).L
                VmaxTemp *= UnitConvert(1).L / UnitConvert(MyU - 1).L

            Catch ex As Exception
                ' On failure the result is 0, but Amax and Vmax still receive whatever Atemp and
                ' VmaxTemp held at that moment.
                DRext = 0.0
            End Try

            Amax = Atemp
            Vmax = VmaxTemp

            Return DRext
        End Function
        ''' <summary>
        ''' Same inputs and outputs as Ax_FromEC8_DxAllow, but it uses a logarithmic displacement
        ''' relation; R is again unused.
        ''' </summary>
        Public Shared Function Ax_FromLiaoWhitman_DxAllow(ByRef DXallow As Double, ByRef S As Double, ByRef R As Double, ByRef I As Double, ByRef Abase As Double,
                                            ByRef VmaxByAmax As Double, ByRef Amax As Double, ByRef Vmax As Double, ByRef MyU As Integer, ByRef St As Double) As Double

            Dim DRext As Double
            Dim Atemp As Double
            Dim VmaxTemp As Double
            Dim Dx As Double

            Try
                Dx = DXallow
                Dx *= (UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx)
                Dx *= 0.01 'cm -> m

                Dim A0 As Double
                Dim g As Double = 9.807
                ' A0 is the peak acceleration in g. It scales the log term, while Atemp in m/s² is
                ' used inside the log.
                A0 = St * S * I * Abase
                Atemp = St * S * I * g * Abase
                VmaxTemp = Atemp * VmaxByAmax

                ' Example with A0 = 0.25, Atemp = 2.45 m/s², Vmax = 0.245 m/s and D = 0.05 m:
                ' ln(0.1225/2.2209) ≈ -2.898, so the result is 0.25·2.898/9.4 ≈ 0.077 g. If D·A
                ' exceeds 37·V², the log is positive and the result turns negative.
                DRext = -(A0 * Math.Log((Dx * Atemp) / (37.0 * Math.Pow(VmaxTemp, 2.0)))) / 9.4

                Atemp *= UnitConvert(1).L / UnitConvert(MyU - 1).L
                VmaxTemp *= UnitConvert(1).L / UnitConvert(MyU - 1).L

            Catch ex As Exception
                DRext = 0.0
            End Try

            Amax = Atemp
            Vmax = VmaxTemp

            Return DRext
        End Function

        ''' <summary>
        ''' Sends the stage to the impervious, pervious or automatic Wood routine. Any other flag
        ''' value does nothing, and exceptions from the called routine are swallowed, which leaves
        ''' the wall arrays as far as that routine got.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood(ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                ByRef MyW As WallAnalysis.WallSolver,
                                ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings,
                                ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyB As BoringHelpers.Boring, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                ByVal UseAverageEQB As Boolean, ByRef tempECHO As String, ByRef DS As SummaryTableBuilder.DesignSection,
                                ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String, ByRef OptRecordXMl As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel)
            ' Calculates seismic loads/pressure due to average earthquake acceleration of ax:
            ' where ax = Ainertial, and
            ' KH = Ainertial / (1-Vinertial)
            ' where Vinertial = the vertical inertial motion.
            ' Generally Vinertial is considered negligible
            ' Therefore by assumption, KH = Ainertial
            Try
                Select Case ST.EQ_kFlag
                    Case EQ_Kflag.Impervious
                        CALC_EQ_Wood_Impervious(MyN, DR_SIDE, MyW, ST, GWT, MyI, OptRecordXMl, MyXML)

                    Case EQ_Kflag.Pervious
                        CALC_EQ_Wood_Pervious(MyN, DR_SIDE, MyW, ST, GWT, MyI, OptRecordXMl, MyXML)

                    Case EQ_Kflag.Automatic
                        CALC_EQ_Wood_Automatic(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, UseAverageEQB, tempECHO, DS, UseCustomLineMode, MySpaceS, OptRecordXMl, MyXML, P3)

                End Select

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Applies a uniform Wood pressure, based on the difference in at-rest total vertical
        ''' stress between the ground surface and the bottom node, on the side given by DR_SIDE (-1
        ''' or 1).
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Impervious(ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                 ByRef MyW As WallAnalysis.WallSolver,
                                 ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings,
                                 ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            ' Calculates seismic loads/pressure due to average earthquake acceleration of ax:
            ' where ax = Ainertial, and
            ' KH = Ainertial / (1-Vinertial)
            ' where Vinertial = the vertical inertial motion.
            ' Generally Vinertial is considered negligible
            ' Therefore by assumption, KH = Ainertial
            Dim j As Integer
            Dim iBot As Integer = MyW.NodeCount
            Dim itip As Integer
            Dim iD As Integer
            Dim Zext As Double
            Dim Zext_extra As Double
            Dim Couple_WaterL As Double
            Dim Couple_WaterR As Double
            Dim Kh As Double
            Dim Kv As Double
            Dim Ky As Double
            Dim SUL() As Double
            Dim SUR() As Double
            Dim Zexc As Double
            Dim U2 As Double
            Dim PI As Double
            Dim Ti As Double
            Dim VSA As Double
            Dim VS2pi As Double
            Dim Efun As Double

            Dim suT As String

            If OptRecordXML Then
                suT = "Calculate seismic pressures with Wood method considering soil as impervious:"
                MyXML.Add_SimpleText(suT)
            End If

            'Get left and right water elevation
            ST.GetLeftRightWaterElev(Couple_WaterL, Couple_WaterR, MyW)
            ' Both sides set the same Zext and iD, and because Zext_extra equals Zext, VS2pi below
            ' is always 0.
            If DR_SIDE = -1 Then
                Zext = MyW.RES.Top - MyW.RES.L
                Zext_extra = Zext
                iD = MyW.NodeCount
            Else
                Zext = MyW.RES.Top - MyW.RES.L
                Zext_extra = Zext
                iD = MyW.NodeCount
            End If
            ' iBot already starts at NodeCount and iD is also NodeCount, so this branch leaves
            ' iBot unchanged and only adds the note to the record.
            If ST.EQ_Hexc Then
                'Apply the pressure only up to excavation
                iBot = iD
                If OptRecordXML Then
                    suT = "Seismic pressures assumed to excavation subgrade at El. " & CStr(Math.Round(MyW.RES.EL(iBot), 3)) & MyI.UnitL
                    MyXML.Add_SimpleText(suT)
                End If
            End If
            ReDim SUL(MyW.NodeCount)
            ReDim SUR(MyW.NodeCount)
            ' The sign of ax is dropped here; the direction comes only from DR_SIDE when values
            ' are written to the wall.
            Kh = Math.Abs(ST.EQ_ax)
            Kv = ST.EQ_az
            Ky = Kh / (1 - Kv)
            Dim Rigid_wall As Double = 1.0#
            ' Scales the pressure by (1 - az), so a vertical acceleration of 0.1 cuts the pressure
            ' by 10 %.
            Rigid_wall = 1.0# - Kv

            ' On the left side the surface elevation is read at the wall's x position, and itip is
            ' the node at that elevation.
            If DR_SIDE = -1 Then
                Zexc = ModMain.Y_Surface(MyW.RES.x, ST)
                itip = MyW.Find_iAtEL(Zexc)

                ' A negative index from Find_iAtEL is moved to the top node 0.
                itip = Math.Max(itip, 0)
                Ti = MyW.AtRestT(iBot, MyN) - MyW.AtRestT(itip, MyN)
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Bot", Math.Round(MyW.AtRestT(iBot, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Top.(" & CStr(Math.Round(Zexc, 3)) & ")", Math.Round(MyW.AtRestT(itip, MyN), 3), MyI.UnitS)
                End If
                ' Example: a stress difference of 200, ax = 0.2 and az = 0.1 give 200·0.2·0.9 =
                ' 36, applied uniformly over the depth. If DR_SIDE is neither -1 nor 1, PI stays 0
                ' and itip 0.
                PI = Ti * Kh * Rigid_wall
                U2 = Couple_WaterL
            ElseIf DR_SIDE = 1 Then
                ' The right side reads the surface at x + W and uses AtRestU. Its itip is not
                ' clamped to 0 as on the left.
                Zexc = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                itip = MyW.Find_iAtEL(Zexc)
                Ti = MyW.AtRestU(iBot, MyN) - MyW.AtRestU(itip, MyN)
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Bot", Math.Round(MyW.AtRestU(iBot, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Top.(" & CStr(Math.Round(Zexc, 3)) & ")", Math.Round(MyW.AtRestU(itip, MyN), 3), MyI.UnitS)
                End If
                PI = Ti * Kh * Rigid_wall
                U2 = Couple_WaterR
            End If


            ' Records the formula as (σ bottom - σ top)(1 - Az)·Ax together with its value.
            If OptRecordXML Then
                Dim GEqu() As String
                ReDim GEqu(3)
                GEqu(0) = MyXML.Return_OneParameter("(" & GREEK_Sigma, "vTot.Bot", "")
                GEqu(1) = MyXML.Return_OneParameter(" - " & GREEK_Sigma, "vTot.El(" & CStr(Math.Round(Zexc, 3)) & ")", "")
                GEqu(2) = MyXML.Return_OneParameter(")(1 - A", "z", "")
                GEqu(3) = MyXML.Return_OneParameter(") A", "x", "")
                MyXML.Add_GenericEquations("q", "h.eq", GEqu, Math.Round(PI, 3), MyI.UnitS & " (Wood earthquake pressure applied as rectangular distribution)")

            End If

            VSA = Math.Max(U2 - Zexc, 0.0#)
            VS2pi = Math.Max(Zext_extra - Zext, 0.0#)

            Efun = 1.0#

#Region "Assign values"
            'assign values
            SUR(itip) += PI
            ' SUR(itip) opens the block at the surface node, and nodes below it get PI in both
            ' arrays, giving a rectangular distribution down to iBot.
            For j = (itip + 1) To iBot

                SUL(j) += PI
                SUR(j) += PI
            Next j

            ' SUR at the bottom node and SUL at the top node are zeroed so the block has a step at
            ' each end.
            SUR(iBot) = 0.0#
            SUL(0) = 0.0#

            ' Clears any nodes below iBot; the Try guards the index range.
            If iBot < MyW.NodeCount Then
                Try
                    For j = iBot + 1 To MyW.NodeCount
                        SUL(j) = 0.0#
                        SUR(j) = 0.0#

                    Next j
                Catch ex As Exception

                End Try

            End If
#End Region
            ' Negative values, from a negative stress difference or az above 1, become zero rather
            ' than suction.
            For j = 0 To iBot
                SUL(j) = Math.Max(SUL(j), 0.0#)
                SUR(j) = Math.Max(SUR(j), 0.0#)
            Next j
#Region "Assign to wall"
            ' Right-side pressures are stored negated, so the wall arrays carry direction by sign,
            ' and the left side keeps positive values.
            If DR_SIDE = 1 Then

                For j = 0 To iBot

                    MyW.EarthquakeAc(j, MyN) = -SUL(j)
                    MyW.EarthquakeAd(j, MyN) = -SUR(j)

                Next j

            Else

                For j = 0 To iBot

                    MyW.EarthquakeAc(j, MyN) = SUL(j)
                    MyW.EarthquakeAd(j, MyN) = SUR(j)

                Next j

            End If
#End Region
#Region "Excavtion case"
            ' With the excavation option, no pressure is left on the lower face of iBot or on any
            ' node below it.
            If ST.EQ_Hexc = True Then
                MyW.EarthquakeAd(iBot, MyN) = 0.0#
                For j = iBot + 1 To MyW.NodeCount

                    If j <= MyW.NodeCount Then

                        MyW.EarthquakeAc(j, MyN) = 0.0#
                        MyW.EarthquakeAd(j, MyN) = 0.0#

                    End If

                Next j

            End If
#End Region
            ' Stores the band for summaries: Ztop is the surface elevation and Utop is the
            ' pressure. Ubot is read back from the wall, so on the right side it carries the minus
            ' sign (e.g. Utop 36 and Ubot -36).
            Try
                ST.EQ_Ztop = Math.Round(Zexc, 3)
                ST.EQ_Zbot = Math.Round(MyW.RES.EL(iBot), 3)
                ST.EQ_Utop = Math.Round(PI, 3)
                ST.EQ_Ubot = Math.Round(MyW.EarthquakeAc(iBot, MyN), 3)
            Catch ex As Exception

            End Try

            ' Echoes the stored, already rounded stage values into the calculation record.
            If OptRecordXML Then
                MyXML.Add_SimpleEqual("EQ", "top", Math.Round(ST.EQ_Utop, 3), MyI.UnitS & " (seismic pressure at Ztop)")
                MyXML.Add_SimpleEqual("Z", "top", Math.Round(ST.EQ_Ztop, 3), MyI.UnitL & " (top elevation for seismic pressures)")
                MyXML.Add_SimpleEqual("EQ", "bot", Math.Round(ST.EQ_Ubot, 3), MyI.UnitS & " (seismic pressure at Zbot)")
                MyXML.Add_SimpleEqual("Z", "bot", Math.Round(ST.EQ_Zbot, 3), MyI.UnitL & " (bottom elevation for seismic pressures)")

            End If

        End Sub

        ''' <summary>
        ''' Same rectangular Wood pressure as the impervious case, but driven by effective vertical
        ''' stress: AtRestV on the left side and ResultsRa on the right.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Pervious(ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                 ByRef MyW As WallAnalysis.WallSolver,
                                 ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings,
                                 ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)

            ' Calculates seismic loads/pressure due to average earthquake acceleration of ax:
            ' where ax = Ainertial, and
            ' KH = Ainertial / (1-Vinertial)
            ' where Vinertial = the vertical inertial motion.
            ' Generally Vinertial is considered negligible
            ' Therefore by assumption, KH = Ainertial
            Dim j As Integer
            Dim iBot As Integer = MyW.NodeCount
            Dim itip As Integer
            Dim iD As Integer
            Dim Zext As Double
            Dim Zext_extra As Double
            Dim Couple_WaterL As Double
            Dim Couple_WaterR As Double
            Dim Kh As Double
            Dim Kv As Double
            Dim Ky As Double
            Dim SUL() As Double
            Dim SUR() As Double
            Dim SVtil() As Double
            Dim Ztop As Double
            Dim U2 As Double
            Dim PiVolT As Double
            Dim Ti As Double
            Dim VSA As Double
            Dim VS2pi As Double
            Dim Efun As Double

            Dim suT As String

            If OptRecordXML Then
                suT = "Calculate seismic pressures with Wood method considering soil as pervious:"
                MyXML.Add_SimpleText(suT)
            End If

            'Get left and right water elevation
            ST.GetLeftRightWaterElev(Couple_WaterL, Couple_WaterR, MyW)

            ' Zext comes from the wall bottom here. Zext_extra copies it, so VS2pi is again 0.
            Zext = MyW.ReturnBottom()
            Zext_extra = Zext
            iD = MyW.NodeCount
            If ST.EQ_Hexc Then
                'Apply the pressure only up to excavation
                iBot = iD

                If OptRecordXML Then
                    suT = "Seismic pressures assumed to excavation subgrade at El. " & CStr(Math.Round(MyW.RES.EL(iBot), 3)) & MyI.UnitL
                    MyXML.Add_SimpleText(suT)
                End If
            End If


            ReDim SUL(MyW.NodeCount)
            ReDim SUR(MyW.NodeCount)
            ReDim SVtil(MyW.NodeCount)

            Kh = Math.Abs(ST.EQ_ax)
            Kv = ST.EQ_az
            Ky = Kh / (1 - Kv)
            Dim Rigid_wall As Double = 1.0#
            Rigid_wall = 1.0# - Kv

            If DR_SIDE = -1 Then
                'Vertical effective stress at toe of the wall

                ST.LeftSurface.GetUpperBound(0) 'unused

                ' The left surface is read at the wall's XCoordinate() rather than at RES.x as in
                ' the impervious routine.
                Ztop = ModMain.Y_Surface(MyW.XCoordinate(), ST)
                itip = MyW.Find_iAtEL(Ztop)

                itip = Math.Max(itip, 0)
                ' Effective-stress difference between the bottom node and the surface node, as
                ' labelled in the record.
                Ti = MyW.AtRestV(iBot, MyN) - MyW.AtRestV(itip, MyN)
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Bot", Math.Round(MyW.AtRestV(iBot, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Top.(" & CStr(Math.Round(Ztop, 3)) & ")", Math.Round(MyW.AtRestV(itip, MyN), 3), MyI.UnitS)
                End If
                PiVolT = Ti * Kh * Rigid_wall 'Scale with rigid wall here

                U2 = Couple_WaterL
            ElseIf DR_SIDE = 1 Then
                'Vertical effective stress of soil at toe of the wall

                Ztop = ModMain.Y_Surface(MyW.XCoordinate() + MyW.RES.W, ST)
                itip = MyW.Find_iAtEL(Ztop)

                itip = Math.Max(itip, 0)
                ' The right side uses ResultsRa for the same difference and, unlike the impervious
                ' routine, clamps itip to 0.
                Ti = MyW.ResultsRa(iBot, MyN) - MyW.ResultsRa(itip, MyN)
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Bot", Math.Round(MyW.ResultsRa(iBot, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Top.(" & CStr(Math.Round(Ztop, 3)) & ")", Math.Round(MyW.ResultsRa(itip, MyN), 3), MyI.UnitS)
                End If


                PiVolT = Ti * Kh * Rigid_wall 'Scale with rigid wall here
                U2 = Couple_WaterR

            End If


            If OptRecordXML Then
                Dim GEqu() As String
                ReDim GEqu(3)
                GEqu(0) = MyXML.Return_OneParameter("(" & GREEK_Sigma, "vEff.Bot", "")
                GEqu(1) = MyXML.Return_OneParameter(" - " & GREEK_Sigma, "vEff.El(" & CStr(Math.Round(Ztop, 3)) & ")", "")
                GEqu(2) = MyXML.Return_OneParameter(")(1 - A", "z", "")
                GEqu(3) = MyXML.Return_OneParameter(") A", "x", "")
                MyXML.Add_GenericEquations("q", "h.eq", GEqu, Math.Round(PiVolT, 3), MyI.UnitS & " (Wood earthquake pressure applied as rectangular distribution)")

            End If


            'Seismic loads are applied as rectangular load only.

            VSA = Math.Max(U2 - MyW.RES.EL(iBot), 0.0#)
            VS2pi = Math.Max(Zext_extra - Zext, 0.0#)

            Efun = 1.0#

#Region "Assign values"

            'assign values

            'Rectangular distribution
            SUR(itip) = PiVolT
            ' SUR(itip) is assigned above rather than added to, and this loop then fills every
            ' lower node with PiVolT, just as in the impervious case.
            For j = (itip + 1) To iBot

                SUL(j) += PiVolT
                SUR(j) += PiVolT
            Next j

            ' Ends the block at the bottom node and removes the value above the top node.
            SUR(iBot) = 0.0#
            SUL(0) = 0.0#

#End Region

            ' Negative values are clamped first, and nodes below iBot are cleared afterwards.
            For j = 0 To iBot
                SUL(j) = Math.Max(SUL(j), 0.0#)
                SUR(j) = Math.Max(SUR(j), 0.0#)

            Next j

            If iBot < MyW.NodeCount Then
                For j = iBot + 1 To MyW.NodeCount
                    SUL(j) = 0.0#
                    SUR(j) = 0.0#
                Next j
            End If

#Region "Assign to wall"

            ' A sign flip for the right side again encodes the direction of the load.
            If DR_SIDE = 1 Then

                For j = 0 To iBot

                    MyW.EarthquakeAc(j, MyN) = -SUL(j)
                    MyW.EarthquakeAd(j, MyN) = -SUR(j)

                Next j

            Else

                For j = 0 To iBot

                    MyW.EarthquakeAc(j, MyN) = SUL(j)
                    MyW.EarthquakeAd(j, MyN) = SUR(j)

                Next j

            End If

#End Region

#Region "Excavtion case"

            ' Excavation option: zero the lower face of the bottom node and every node below it.
            If ST.EQ_Hexc = True Then
                MyW.EarthquakeAd(iBot, MyN) = 0.0#
                For j = iBot + 1 To MyW.NodeCount

                    If j <= MyW.NodeCount Then

                        MyW.EarthquakeAc(j, MyN) = 0.0#
                        MyW.EarthquakeAd(j, MyN) = 0.0#

                    End If

                Next j

            End If

#End Region
            ' Stores the top elevation, the rectangular pressure and the bottom value read back
            ' from the wall. The bottom value takes the right-side minus sign.
            Try
                ST.EQ_Ztop = Math.Round(Ztop, 3)
                ST.EQ_Zbot = Math.Round(MyW.RES.EL(iBot), 3)
                ST.EQ_Utop = Math.Round(PiVolT, 3)
                ST.EQ_Ubot = Math.Round(MyW.EarthquakeAc(iBot, MyN), 3)
            Catch ex As Exception

            End Try

            ' Adds the four stored summary values, with units, to the calculation record.
            If OptRecordXML Then
                MyXML.Add_SimpleEqual("EQ", "top", Math.Round(ST.EQ_Utop, 3), MyI.UnitS & " (seismic pressure at Ztop)")
                MyXML.Add_SimpleEqual("Z", "top", Math.Round(ST.EQ_Ztop, 3), MyI.UnitL & " (top elevation for seismic pressures)")
                MyXML.Add_SimpleEqual("EQ", "bot", Math.Round(ST.EQ_Ubot, 3), MyI.UnitS & " (seismic pressure at Zbot)")
                MyXML.Add_SimpleEqual("Z", "bot", Math.Round(ST.EQ_Zbot, 3), MyI.UnitL & " (bottom elevation for seismic pressures)")

            End If

        End Sub
    End Class
End Module
