Partial Friend Module CylinderDrawings
    Partial Public Class PileRenderer

        Sub DrawCapacity(ByRef G As Graphics,
                    HelixAnchor As MOD_Helical.Helical_Anchor,
                    ByVal i As Integer,
                    ByVal LeftCorner As Integer,
                    ByVal UpCorner As Integer,
                    ByRef V As GraphDrawing2.GraphSettings,
                    ByVal projectInfo As ProjectInfoHelper.ProjectInfo2,
                    ByRef InclinedLoads3dIsSet As Boolean,
                    ByRef baseLoadGroup As Integer,
                    ByRef IsFullColor As Boolean,
                    ByRef FontType As Font,
                    ByRef dimencoeff As Double,
                    ByRef Project3D As SummaryTableBuilder.DesignSection,
                    ByRef AxialLoadIsSet As Boolean,
                    ByRef LateralLoadIsSet As Boolean,
                    ByRef MomentLoadIsSet As Boolean,
                    ByRef IsFirstPlanAnalysis As Boolean,
                    ByRef LoadGroupByLoadGroup As Boolean)

            Dim CAPACitYFX As String = Nothing
            Dim CAPACitYFY As String = Nothing

            Dim CAPACitYGEOFX As String = Nothing
            Dim CAPACitYGEOFY As String = Nothing

            Dim CAPACitYFXTens As String = Nothing
            Dim CAPACitYFXTensDown As String = Nothing
            Dim CAPACitYFYTens As String = Nothing
            Dim CAPACitYFYTensDown As String = Nothing
            Dim settlemntCap As String = Nothing

            ' Nothing is drawn unless the section is calculated and Results.ResultsExist holds
            ' True at index i. The upper-bound test comes first and AndAlso stops there, so an
            ' index past the end of ResultsExist skips drawing instead of throwing. The string
            ' variables above start as Nothing, and only the branches that apply fill them.
            If Project3D.IsCalculated Then
                If Results.ResultsExist.GetUpperBound(0) >= i AndAlso (Project3D.IsCalculated And Results.ResultsExist(i)) Then

                    ' When IsFirstPlanAnalysis is False, the values come from the geotechnical and
                    ' cylinder-method arrays. Otherwise the axial, lateral and moment load flags
                    ' decide which cylinder-method or individual-plate pairs appear. Every entry
                    ' is built the same way: a decoded label, the value rounded to the project's
                    ' RoundingDigits, the decoded piece that sits before each unit, and the force
                    ' unit.
                    If IsFirstPlanAnalysis = False Then
                        ' Without load-group-by-load-group mode, only four entries are filled:
                        ' PallGEOtension, PallGEO, PultGEOtension and PultGEO at index i.
                        If LoadGroupByLoadGroup = False Then
                            CAPACitYFX = TextDecoder.Decode("", 57423) & Math.Round(Results.PallGEOtension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYGEOFX = TextDecoder.Decode("", 62742) & Math.Round(Results.PallGEO(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFXTens = TextDecoder.Decode("", 59756) & Math.Round(Results.PultGEOtension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYGEOFY = TextDecoder.Decode("", 61781) & Math.Round(Results.PultGEO(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                        Else
                            'With Section Capacity
                            CAPACitYFX = TextDecoder.Decode("", 58880) & Math.Round(Results.FXcylinderMethod_Tension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            ' Each array here is shown together with its _ULT counterpart. That
                            ' gives three section pairs: cylinder tension, plate tension and
                            ' plate. The soil pair below comes from the plain cylinder-method
                            ' arrays.
                            CAPACitYFXTens = TextDecoder.Decode("", 62351) & Math.Round(Results.FXcylinderMethod_Tension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFY = TextDecoder.Decode("", 60294) & Math.Round(Results.FXindividualPlateTension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFYTens = TextDecoder.Decode("", 61241) & Math.Round(Results.FXindividualPlateTension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFXTensDown = TextDecoder.Decode("", 57760) & Math.Round(Results.FXindividualPlate(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFYTensDown = TextDecoder.Decode("", 62179) & Math.Round(Results.FXindividualPlate_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit

                            'With Soil Capacity
                            CAPACitYGEOFX = TextDecoder.Decode("", 61174) & Math.Round(Results.FXcylinderMethod(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYGEOFY = TextDecoder.Decode("", 62864) & Math.Round(Results.FXcylinderMethod_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit

                            ' For a non-helical pile, the four cylinder-method entries are rebuilt
                            ' from the same arrays with other decoded labels and replace the ones
                            ' set just above. The individual-plate entries are kept and still
                            ' appear in the load-group caption.
                            If Not IsHelical() Then
                                CAPACitYFX = TextDecoder.Decode("", 62938) & Math.Round(Results.FXcylinderMethod_Tension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYFXTens = TextDecoder.Decode("", 58643) & Math.Round(Results.FXcylinderMethod_Tension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYGEOFX = TextDecoder.Decode("", 63695) & Math.Round(Results.FXcylinderMethod(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYGEOFY = TextDecoder.Decode("", 59526) & Math.Round(Results.FXcylinderMethod_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            End If
                        End If

                        ' Because And does not short-circuit, PYcriteria(i), Stages(i) and both
                        ' stage flags are all read whenever PYcriteria exists, so both arrays need
                        ' an entry at i. The settlement entry is kept only when PallGEO exceeds
                        ' the value from BinaryResources.GetDouble(8) and both settlement settings
                        ' are on.
                        If Results.PYcriteria IsNot Nothing AndAlso (Results.PYcriteria(i).PallGEO > BinaryResources.GetDouble(8) And Project3D.Stages(i).GeneralInfo.DefineCapFromSettlement And Project3D.Stages(i).GeneralInfo.PerformSettlementAnalysis) Then
                            settlemntCap = "Pall_s=" & Math.Round(Results.PYcriteria(i).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                        End If

                    ElseIf AxialLoadIsSet Then
                        ' The helical and non-helical branches under axial load read the same
                        ' arrays. A lateral load gives the tension cylinder-method pair and a
                        ' moment load gives the plate-tension pair. When both flags are set, both
                        ' pairs appear.
                        If IsHelical() Then
                            If LateralLoadIsSet = True Then
                                CAPACitYFX = TextDecoder.Decode("", 61291) & Math.Round(Results.FXcylinderMethod_Tension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYFXTens = TextDecoder.Decode("", 59105) & Math.Round(Results.FXcylinderMethod_Tension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            End If

                            If MomentLoadIsSet Then
                                CAPACitYGEOFX = TextDecoder.Decode("", 59327) & Math.Round(Results.FXindividualPlateTension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYGEOFY = TextDecoder.Decode("", 60056) & Math.Round(Results.FXindividualPlateTension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            End If

                        Else

                            If LateralLoadIsSet Then
                                CAPACitYFX = TextDecoder.Decode("", 57475) & Math.Round(Results.FXcylinderMethod_Tension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYFXTens = TextDecoder.Decode("", 62811) & Math.Round(Results.FXcylinderMethod_Tension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            End If

                            If MomentLoadIsSet Then
                                CAPACitYGEOFX = TextDecoder.Decode("", 59327) & Math.Round(Results.FXindividualPlateTension(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                                CAPACitYGEOFY = TextDecoder.Decode("", 60056) & Math.Round(Results.FXindividualPlateTension_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            End If

                        End If

                    ElseIf IsHelical() Then
                        If LateralLoadIsSet Then
                            CAPACitYFX = TextDecoder.Decode("", 60319) & Math.Round(Results.FXcylinderMethod(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYFXTens = TextDecoder.Decode("", 59335) & Math.Round(Results.FXcylinderMethod_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                        End If

                        If MomentLoadIsSet Then
                            CAPACitYGEOFX = TextDecoder.Decode("", 58107) & Math.Round(Results.FXindividualPlate(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                            CAPACitYGEOFY = TextDecoder.Decode("", 59745) & Math.Round(Results.FXindividualPlate_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                        End If

                    ElseIf LateralLoadIsSet Then
                        CAPACitYFX = TextDecoder.Decode("", 59089) & Math.Round(Results.FXcylinderMethod(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                        CAPACitYFXTens = TextDecoder.Decode("", 61827) & Math.Round(Results.FXcylinderMethod_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & TextDecoder.Decode("", 62483) & CountryLookup.GeneralInfo().ForceUnit
                    End If

                    ' The = "" test also matches Nothing in VB. Four entries that are still unset
                    ' get the decoded unit-prefix text, so the non-load-group caption keeps its
                    ' four tab columns. CAPACitYFY, CAPACitYFYTens and the two Down entries are
                    ' not padded.
                    If CAPACitYFX = "" Then CAPACitYFX = TextDecoder.Decode("", 62483)
                    If CAPACitYGEOFX = "" Then CAPACitYGEOFX = TextDecoder.Decode("", 62483)
                    If CAPACitYFXTens = "" Then CAPACitYFXTens = TextDecoder.Decode("", 62483)
                    If CAPACitYGEOFY = "" Then CAPACitYGEOFY = TextDecoder.Decode("", 62483)

                    Dim blu As New Pen(Color.DimGray)
                    Dim brs As New SolidBrush(Color.Black)

                    Dim Initialmultiplyer As Integer
                    Dim Xsee As Double
                    ' Screen X is measured from Xmin, or from Xmax when the axis is reversed, with
                    ' the sign flipped so the picture mirrors. Example: Xmax 10, Pile.X 4, XScale
                    ' 20 and LeftCorner 50 give PileX = 50 + (4 − 10)(−1)(20) = 170.
                    If V.ReverseXAxis = False Then
                        Initialmultiplyer = 1
                        Xsee = V.Xmin
                    Else
                        Initialmultiplyer = -1
                        Xsee = V.Xmax
                    End If
                    Dim Ini As Integer
                    Dim Zsee As Double
                    ' The vertical origin follows the same rule. With DrawCurve False the distance
                    ' is measured from Ymin with a positive sign. With DrawCurve True it is
                    ' measured from Ymax with a negative sign.
                    If V.DrawCurve = False Then
                        Ini = 1
                        Zsee = V.Ymin
                    Else
                        Ini = -1
                        Zsee = V.Ymax
                    End If
                    Dim cambot As String

                    Dim PileX As Integer
                    Dim PileCoord As Integer

                    ' Assigning these Double expressions to Integer rounds to the nearest whole
                    ' pixel. PileCoord is also lifted by the stored GetDouble(97) offset.
                    PileX = LeftCorner + (Pile.X - Xsee) * Initialmultiplyer * V.XScale
                    PileCoord = UpCorner + (Pile.Z - Zsee) * Ini * V.YScale - BinaryResources.GetDouble(97)

                    ' temporaryheight is one unscaled line of FontType, measured from a carriage
                    ' return, and it is the unit for every later offset. FontHeight starts as that
                    ' line scaled by BinaryResources.GetFloat(4).
                    Dim FontHeight As Integer = CInt(BinaryResources.GetFloat(4) * G.MeasureString(vbCr, FontType).Height)
                    Dim temporaryheight As Integer = G.MeasureString(vbCr, FontType).Height

                    ' The two modes order the entries differently. Load-group mode puts a tab
                    ' after every one of its eight entries, so the caption ends in a tab.
                    If LoadGroupByLoadGroup = False Then
                        cambot = CAPACitYFXTens & vbTab & CAPACitYGEOFY & vbTab & CAPACitYFX & vbTab & CAPACitYGEOFX
                    Else
                        cambot = CAPACitYFY & vbTab
                        cambot = cambot & CAPACitYFYTens & vbTab
                        cambot = cambot & CAPACitYFX & vbTab
                        cambot = cambot & CAPACitYFXTens & vbTab
                        cambot = cambot & CAPACitYFXTensDown & vbTab
                        cambot = cambot & CAPACitYFYTensDown & vbTab
                        cambot = cambot & CAPACitYGEOFX & vbTab
                        cambot = cambot & CAPACitYGEOFY & vbTab
                    End If

                    ' A settlement entry replaces FontHeight with six lines, discarding the scaled
                    ' start value. Load-group mode then adds four lines, so with both the height
                    ' is ten lines.
                    If settlemntCap <> "" Then
                        cambot = cambot & vbTab & settlemntCap
                        FontHeight = temporaryheight * 6
                    End If

                    If LoadGroupByLoadGroup Then
                        FontHeight = FontHeight + temporaryheight * 4
                    End If

                    ' The capacity ratio goes at the front of the caption and is rounded to three
                    ' decimals, not to RoundingDigits. It also adds GetDouble(447) lines to
                    ' FontHeight. Note that it reads Results.CapacityRatio, not a value indexed by
                    ' i.
                    If Results.HasCapacityRatio AndAlso Results.CapacityRatio > BinaryResources.GetDouble(8) Then
                        cambot = TextDecoder.Decode("", 60000) & Math.Round(Results.CapacityRatio, 3) & CountryLookup.GeneralInfo().RatioUnit & vbTab & cambot
                        FontHeight = FontHeight + temporaryheight * BinaryResources.GetDouble(447)
                    End If

                    ' The layout width is GetInt(440) / GetDouble(96) line heights. MeasureString
                    ' wraps the caption to that width and returns the size it needs, which is then
                    ' used only to place the text.
                    Dim layouarea As New SizeF(BinaryResources.GetInt(440) * temporaryheight / BinaryResources.GetDouble(96), FontHeight)
                    layouarea = G.MeasureString(cambot, FontType, layouarea)

                    Dim XforBase As Integer
                    ' The caption's right edge sits GetDouble(83) line heights to the left of
                    ' PileX. Its bottom sits above PileCoord by one line divided by GetDouble(43).
                    XforBase = PileX - layouarea.Width - temporaryheight * BinaryResources.GetDouble(83)
                    Dim YforBase As Integer
                    YforBase = PileCoord - layouarea.Height - temporaryheight / BinaryResources.GetDouble(43)
                    ' The caption is raised again by FontHeight times |cos| of Pile.Angle scaled
                    ' by GetDouble(10) / GetDouble(90). When Pile.Angle is 0 the cosine is 1 and
                    ' the whole FontHeight is applied; the shift shrinks as the cosine falls.
                    YforBase = YforBase + (-FontHeight) * Math.Abs(Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))

                    ' The text is drawn at a point with the black brush, so layouarea sets only
                    ' its position and does not clip it.
                    G.DrawString(cambot, FontType, brs, XforBase, YforBase)

                End If
            End If

        End Sub

        ''' <summary>
        ''' GraphX is the screen distance from the first anchor's pile X to ProjectInfo.Right, less
        ''' two stored margins and clamped below by GetInt(295). GraphY changes only in the
        ''' capacity-ratio case below. Anchors3 must hold at least one anchor.
        ''' </summary>
        Sub SetGraphPositionsFromRight(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef V As GraphDrawing2.GraphSettings, ByRef GraphX As Integer, ByRef GraphY As Integer, ByRef ViewOptions() As Boolean)
            Dim RightDistance As Integer = (designSection.ProjectInfo.Right - designSection.Anchors3(0).Pile.X) * V.XScale
            RightDistance = RightDistance - BinaryResources.GetInt(38)
            GraphX = RightDistance - BinaryResources.GetInt(37)
            GraphX = Math.Max(GraphX, BinaryResources.GetInt(295))
            ' VB evaluates And and AndAlso left to right at the same precedence. So IsHelical and
            ' HasCapacityRatio are read only when the view option and IsCalculated are both True.
            ' In that case both sizes become stored fractions of RightDistance, each with its own
            ' lower clamp.
            If ViewOptions(BinaryResources.GetInt(257)) And designSection.IsCalculated AndAlso designSection.Anchors3(0).IsHelical() AndAlso designSection.Anchors3(0).Results.HasCapacityRatio Then
                GraphX = BinaryResources.GetDouble(17) * RightDistance - BinaryResources.GetDouble(288)
                GraphY = BinaryResources.GetDouble(5) * RightDistance - BinaryResources.GetDouble(288)
                GraphX = Math.Max(GraphX, BinaryResources.GetInt(295))
                GraphY = Math.Max(GraphY, BinaryResources.GetInt(54))
            End If
        End Sub

        ''' <summary>
        ''' The result starts from the stage's Settlement_Ymax and is raised to the largest y(1)
        ''' among the PY points of PYcriteria(Ccomb), so it is never below the stage setting.
        ''' Example: Settlement_Ymax 25 with y(1) values 10 and 40 returns 40. When PYcriteria
        ''' exists, PY must be an allocated array, because its upper bound is read before anything
        ''' else.
        ''' </summary>
        Function SettlementPY_ReturnYmax(ByRef Ccomb As Integer, ByRef designSection As SummaryTableBuilder.DesignSection) As Double

            Dim YminPY As Double = designSection.Stages(Ccomb).GeneralInfo.Settlement_Ymax

            If Results.PYcriteria IsNot Nothing Then
                For j As Integer = 0 To Results.PYcriteria(Ccomb).PY.GetUpperBound(0)
                    If Results.PYcriteria(Ccomb).PY IsNot Nothing Then YminPY = Math.Max(YminPY, Results.PYcriteria(Ccomb).PY(j).y(1))

                Next
            End If
            Return YminPY
        End Function

        ''' <summary>
        ''' Both outputs are seeded with the GetDouble(8) value. As written, MinH collects the
        ''' largest HReaction_XX and MaxH the smallest, each bounded by that seed. Ccomb is not
        ''' read.
        ''' </summary>
        Sub ReturnMaxMinHreact(ByRef Ccomb As Integer, ByRef MaxH As Double, ByRef MinH As Double, ByRef s As MOD_HelicalPileResults.StressPoint)

            MaxH = BinaryResources.GetDouble(8)
            MinH = BinaryResources.GetDouble(8)

            For i = 0 To s.PYpileRES.GetUpperBound(0)


                MinH = Math.Max(MinH, s.PYpileRES(i).HReaction_XX)
                MaxH = Math.Min(MaxH, s.PYpileRES(i).HReaction_XX)

            Next
        End Sub


        ''' <summary>
        ''' This overload runs the array version over the current Results.StressPoints.
        ''' </summary>
        Function ReturnMaxMomentXX() As Double
            Return ReturnMaxMomentXX(Results.StressPoints)
        End Function
        ''' <summary>
        ''' The minimum and maximum XX moments are gathered separately and the larger magnitude is
        ''' returned. Example: a minimum of −12 and a maximum of 8 return 12.
        ''' </summary>
        Function ReturnMaxMomentXX(ByRef cds() As MOD_HelicalPileResults.StressPoint) As Double
            Dim MaximcomboMin As Double
            Dim MaximcomboMax As Double
            ReturnMaxMinMomentXX(MaximcomboMin, MaximcomboMax, cds)
            Return Math.Max(Math.Abs(MaximcomboMin), Math.Abs(MaximcomboMax))
        End Function

        ''' <summary>
        ''' Each stress point's extremes are folded in: Maximcombo keeps the lowest minimum and
        ''' MaximcomboMax the highest maximum. A zero-length array leaves both at the GetDouble(8)
        ''' seed, and a Nothing array throws at GetUpperBound.
        ''' </summary>
        Sub ReturnMaxMinMomentXX(ByRef Maximcombo As Double, ByRef MaximcomboMax As Double, ByRef cds() As MOD_HelicalPileResults.StressPoint)
            Maximcombo = BinaryResources.GetDouble(8)
            MaximcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To cds.GetUpperBound(0)
                Dim MaxcomboMin As Double
                Dim MaxcomboMAX As Double
                ReturnMaxMinMomentXXbase(i, MaxcomboMin, MaxcomboMAX, cds(i))
                Maximcombo = Math.Min(MaxcomboMin, Maximcombo)
                MaximcomboMax = Math.Max(MaxcomboMAX, MaximcomboMax)
            Next
        End Sub

        ''' <summary>
        ''' Bottom and top XX moments of every PYpileRES element are scanned. With Cap, McapXX
        ''' raises the maximum and its negation lowers the minimum, so a cap moment of 5 forces max
        ''' ≥ 5 and min ≤ −5. Ccomb is not read.
        ''' </summary>
        Sub ReturnMaxMinMomentXXbase(ByRef Ccomb As Integer, ByRef MaxcomboMin As Double, ByRef MaxcomboMax As Double, ByRef s As MOD_HelicalPileResults.StressPoint, Optional Cap As Boolean = False)
            MaxcomboMin = BinaryResources.GetDouble(8)
            MaxcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To s.PYpileRES.GetUpperBound(0)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).MBOT_XX)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).MTOP_XX)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).MBOT_XX)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).MTOP_XX)
            Next
            If Cap Then
                For i = 0 To s.PYpileRES.GetUpperBound(0)
                    MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).McapXX)
                    MaxcomboMin = Math.Min(MaxcomboMin, -s.PYpileRES(i).McapXX)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Only the largest signed MBOT_COMB or MTOP_COMB is kept, not a magnitude. Combined
        ''' moments below the seed value therefore never show up in Maxmoment.
        ''' </summary>
        Sub ReturnMaxMomentXXComb(ByRef Ccomb As Integer, ByRef Maxmoment As Double, ByRef s As MOD_HelicalPileResults.StressPoint)
            Maxmoment = BinaryResources.GetDouble(8)
            For i = 0 To s.PYpileRES.GetUpperBound(0)

                Maxmoment = Math.Max(Maxmoment, s.PYpileRES(i).MBOT_COMB)
                Maxmoment = Math.Max(Maxmoment, s.PYpileRES(i).MTOP_COMB)
            Next

        End Sub

        ''' <summary>
        ''' This is the YY counterpart of ReturnMaxMomentXX and uses Results.StressPoints.
        ''' </summary>
        Function ReturnMaxMomentYY() As Double
            Return ReturnMaxMomentYY(Results.StressPoints)
        End Function
        ''' <summary>
        ''' It returns the larger magnitude of the extreme minimum and maximum YY moments across all
        ''' points.
        ''' </summary>
        Function ReturnMaxMomentYY(ByRef cds() As MOD_HelicalPileResults.StressPoint) As Double
            Dim MaximcomboMin As Double
            Dim MaximcomboMax As Double
            ReturnMaxMinMomentYY(MaximcomboMin, MaximcomboMax, cds)
            Return Math.Max(Math.Abs(MaximcomboMin), Math.Abs(MaximcomboMax))
        End Function

        ''' <summary>
        ''' The call inside the loop resolves to the per-point overload of the same name because its
        ''' first argument is an Integer. An empty array leaves both outputs at the seed.
        ''' </summary>
        Sub ReturnMaxMinMomentYY(ByRef Maximcombo As Double, ByRef MaximcomboMax As Double, ByRef cds() As MOD_HelicalPileResults.StressPoint)
            Maximcombo = BinaryResources.GetDouble(8)
            MaximcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To cds.GetUpperBound(0)
                Dim MaxcomboMin As Double
                Dim MaxcomboMAX As Double
                ReturnMaxMinMomentYY(i, MaxcomboMin, MaxcomboMAX, cds(i))
                Maximcombo = Math.Min(MaxcomboMin, Maximcombo)
                MaximcomboMax = Math.Max(MaxcomboMAX, MaximcomboMax)
            Next
        End Sub

        ''' <summary>
        ''' This mirrors the XX version using MBOT_YY, MTOP_YY and, with Cap, ±McapYY.
        ''' </summary>
        Sub ReturnMaxMinMomentYY(ByRef Ccomb As Integer, ByRef MaxcomboMin As Double, ByRef MaxcomboMax As Double, ByRef s As MOD_HelicalPileResults.StressPoint, Optional Cap As Boolean = False)
            MaxcomboMin = BinaryResources.GetDouble(8)
            MaxcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To s.PYpileRES.GetUpperBound(0)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).MBOT_YY)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).MTOP_YY)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).MBOT_YY)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).MTOP_YY)
            Next

            If Cap Then
                For i = 0 To s.PYpileRES.GetUpperBound(0)
                    MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).McapYY)
                    MaxcomboMin = Math.Min(MaxcomboMin, -s.PYpileRES(i).McapYY)
                Next
            End If

        End Sub



        ''' <summary>
        ''' Cap is passed through unchanged to the array version, which includes cap shears when it
        ''' is True.
        ''' </summary>
        Function ReturnMaxShearXX(ByVal Cap As Boolean) As Double
            Return ReturnMaxShearXX(Results.StressPoints, Cap)
        End Function
        Function ReturnMaxShearXX(ByRef cds() As MOD_HelicalPileResults.StressPoint, ByVal Cap As Boolean) As Double
            Dim MaximcomboMin As Double
            Dim MaximcomboMax As Double
            ReturnMaxMinShearXX(MaximcomboMin, MaximcomboMax, cds, Cap)
            Return Math.Max(Math.Abs(MaximcomboMin), Math.Abs(MaximcomboMax))
        End Function
        ''' <summary>
        ''' Each point goes to ReturnMaxMinShear, which reads only XX member shears but adds both XX
        ''' and YY cap shears when Cap is set.
        ''' </summary>
        Sub ReturnMaxMinShearXX(ByRef Maximcombo As Double, ByRef MaximcomboMax As Double, ByRef cds() As MOD_HelicalPileResults.StressPoint, ByVal Cap As Boolean)
            Maximcombo = BinaryResources.GetDouble(8)
            MaximcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To cds.GetUpperBound(0)
                Dim MaxcomboMin As Double
                Dim MaxcomboMAX As Double
                ReturnMaxMinShear(i, MaxcomboMin, MaxcomboMAX, cds(i), Cap)
                Maximcombo = Math.Min(MaxcomboMin, Maximcombo)
                MaximcomboMax = Math.Max(MaxcomboMAX, MaximcomboMax)
            Next
        End Sub

        ''' <summary>
        ''' Without Cap, the range covers only VBOT_XX and VTOP_XX. With Cap, VcapBOT and VcapBOTYY
        ''' can raise the maximum, and VcapTOP and VcapTOPYY can lower the minimum.
        ''' </summary>
        Sub ReturnMaxMinShear(ByRef Ccomb As Integer, ByRef MaxcomboMin As Double, ByRef MaxcomboMax As Double, ByRef s As MOD_HelicalPileResults.StressPoint, ByVal Cap As Boolean)
            MaxcomboMin = BinaryResources.GetDouble(8)
            MaxcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To s.PYpileRES.GetUpperBound(0)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VBOT_XX)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VTOP_XX)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VBOT_XX)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VTOP_XX)
            Next


            If Cap Then
                For i = 0 To s.PYpileRES.GetUpperBound(0)
                    MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VcapBOT)
                    MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VcapBOTYY)
                    MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VcapTOP)
                    MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VcapTOPYY)
                Next
                ' The minimum becomes the smaller of the maximum and −|minimum|, so it is never
                ' positive. Example: a minimum of 3 and a maximum of 10 give Math.Min(10, −3) =
                ' −3.
                MaxcomboMin = Math.Min(MaxcomboMax, -Math.Abs(MaxcomboMin))
            End If
        End Sub


        ''' <summary>
        ''' The YY shear helpers take no Cap argument, so their range never includes cap shears.
        ''' </summary>
        Function ReturnMaxShearYY() As Double
            Return ReturnMaxShearYY(Results.StressPoints)

        End Function
        ''' <summary>
        ''' It returns the larger of |minimum| and |maximum| YY shear across all stress points.
        ''' </summary>
        Function ReturnMaxShearYY(ByRef cds() As MOD_HelicalPileResults.StressPoint) As Double
            Dim MaximcomboMin As Double
            Dim MaximcomboMax As Double
            ReturnMaxMinShearYY(MaximcomboMin, MaximcomboMax, cds)
            Return Math.Max(Math.Abs(MaximcomboMin), Math.Abs(MaximcomboMax))
        End Function

        ''' <summary>
        ''' As with the moments, the Integer first argument selects the per-point overload of the
        ''' same name.
        ''' </summary>
        Sub ReturnMaxMinShearYY(ByRef Maximcombo As Double, ByRef MaximcomboMax As Double, ByRef cds() As MOD_HelicalPileResults.StressPoint)
            Maximcombo = BinaryResources.GetDouble(8)
            MaximcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To cds.GetUpperBound(0)
                Dim MaxcomboMin As Double
                Dim MaxcomboMAX As Double
                ReturnMaxMinShearYY(i, MaxcomboMin, MaxcomboMAX, cds(i))
                Maximcombo = Math.Min(MaxcomboMin, Maximcombo)
                MaximcomboMax = Math.Max(MaxcomboMAX, MaximcomboMax)
            Next
        End Sub

        ''' <summary>
        ''' Only VBOT_YY and VTOP_YY are scanned, starting from the GetDouble(8) seed. Ccomb is not
        ''' read.
        ''' </summary>
        Sub ReturnMaxMinShearYY(ByRef Ccomb As Integer, ByRef MaxcomboMin As Double, ByRef MaxcomboMax As Double, ByRef s As MOD_HelicalPileResults.StressPoint)
            MaxcomboMin = BinaryResources.GetDouble(8)
            MaxcomboMax = BinaryResources.GetDouble(8)
            For i = 0 To s.PYpileRES.GetUpperBound(0)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VBOT_YY)
                MaxcomboMax = Math.Max(MaxcomboMax, s.PYpileRES(i).VTOP_YY)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VBOT_YY)
                MaxcomboMin = Math.Min(MaxcomboMin, s.PYpileRES(i).VTOP_YY)
            Next
        End Sub


        ''' <summary>
        ''' Like the other parameterless helpers here, this works on the current
        ''' Results.StressPoints and returns both extremes through its ByRef arguments.
        ''' </summary>
        Sub ReturnMaxMinDZ(ByRef MaxcomboMin As Double, ByRef MaxcomboMax As Double)
            ReturnMaxMinDZ(MaxcomboMin, MaxcomboMax, Results.StressPoints)
        End Sub


    End Class

End Module
