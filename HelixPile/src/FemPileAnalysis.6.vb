Partial Friend Module FemPileAnalysis
    Partial Public Class CalculationInputs

        ''' <summary>
        ''' Picks a value by the band ST falls in. The thresholds are tested in the written order
        ''' and the first one ST does not exceed decides the result, so the bands only nest as
        ''' intended if the stored thresholds rise from test to test. ST is passed ByRef but is
        ''' never written.
        ''' </summary>
        Function HDPE_ReturnInstall_FactorST(ByRef ST As Double) As Double
            ' At or below the first threshold the function returns that threshold value itself, so
            ' every ST in this band gets the same result.
            If ST <= BinaryResources.GetDouble(9) Then Return BinaryResources.GetDouble(9)
            If ST <= BinaryResources.GetDouble(95) Then
                Return BinaryResources.GetDouble(248)
            ElseIf ST <= BinaryResources.GetDouble(306) Then
                Return BinaryResources.GetDouble(2706)
            Else
                ' Reached when ST exceeds every threshold above. A NaN ST fails every comparison
                ' and also ends here.
                Return BinaryResources.GetDouble(234)
            End If
        End Function
        ''' <summary>
        ''' Evaluates a two-term expression in MQ. MQ combines (P − r0) raised to one stored
        ''' exponent with r0 and the scaled raverage raised to another, so P and r0 must share a
        ''' unit, while raverage is first multiplied by DR_TBD.Scale. Nothing is checked: a zero r0
        ''' or raverage makes the denominator zero, and Double arithmetic then yields Infinity or
        ''' NaN rather than an exception. If P &lt; r0 and the exponent is not whole, ^ returns NaN.
        ''' </summary>
        Function HDPE_OvalityReissnerEffect(ByRef P As Double, ByRef vPropertyValue As Double, ByRef r0 As Double, ByRef raverage As Double, ByRef DR_TBD As ProjectInfoHelper.ProjectInfo2) As Double
            Dim MQ = BinaryResources.GetDouble(83) * (BinaryResources.GetDouble(9) - vPropertyValue ^ BinaryResources.GetDouble(11)) * (P - r0) ^ BinaryResources.GetDouble(15) / (BinaryResources.GetDouble(487) * r0 ^ BinaryResources.GetDouble(11) * (raverage * DR_TBD.Scale) ^ BinaryResources.GetDouble(11))
            ' The result is a weighted sum of MQ and of MQ raised to the same exponent used for r0
            ' and raverage above, with both weights read from BinaryResources.
            Return BinaryResources.GetDouble(431) * MQ + BinaryResources.GetDouble(3042) * MQ ^ BinaryResources.GetDouble(11)
        End Function

        ''' <summary>
        ''' When TemperatureCalc is at or below the stored code, copies the instance's two
        ''' temperatures onto every point of FLS, OperationalTemperature into Pull and
        ''' InstallationTemperature into Overload; otherwise the points keep the temperatures they
        ''' already carry. AddTemperatureStress reads these two members as a temperature difference,
        ''' and PerformBendingAnalysis_FEM2D reads Pull to pick a temperature-dependent modulus, so
        ''' this has to run before both.
        ''' </summary>
        Sub SetResTemperatures(ByRef FLS As StageResult)

            If TemperatureCalc <= BinaryResources.GetInt(0) Then
                For Each item In FLS.Points
                    item.Pull = Me.OperationalTemperature
                    item.Overload = Me.InstallationTemperature
                Next
            End If


        End Sub

        ''' <summary>
        ''' Adds a thermal stress to each point of FL: Pull − Overload, times PP.Section.E scaled by
        ''' PR.GeneralInfo.Ratio, times the expansion coefficient for the project's unit system. The
        ''' product overwrites INST.Thickness and is also added into INST.Span. Calling this twice
        ''' on the same results therefore doubles the thermal part of INST.Span, while
        ''' INST.Thickness still shows a single contribution.
        ''' </summary>
        Sub AddTemperatureStress(ByRef PP As PageCache.Entry, ByRef FL As StageResult, ByRef PR As CountryLookup.ProjectModel)




            ' Sections whose TYPE equals this stored code leave before any point is touched, so
            ' their INST.Thickness and INST.Span keep their earlier values.
            If PP.TYPE = BinaryResources.GetInt(0) Then Exit Sub
            Dim E_TM = PP.Section.E * PR.GeneralInfo.Ratio
            Dim a_T = PP.ReturnThermalExpansionCoefficient(PR.GeneralInfo.UnitSystem)
            For Each item In FL.Points
                ' Example: Pull 40, Overload 15, E_TM 800 and a_T 0.0002 give 25 × 800 × 0.0002 =
                ' 4, which is stored in INST.Thickness and added to INST.Span. A point where Pull
                ' equals Overload gets zero.
                item.INST.Thickness = (item.Pull - item.Overload) * E_TM * a_T
                item.INST.Span += item.INST.Thickness
            Next


        End Sub


        ''' <summary>
        ''' Collects the report's assumption rows as header/text pairs, choosing each row's text
        ''' from the instance's mode settings, and then copies them into a two-dimensional String
        ''' array for printing. Most blocks add a row whatever the mode, using a default text when
        ''' no case matches. Several Select blocks add nothing for an unmatched mode, and two groups
        ''' of rows depend on which codes TypeOfResults contains, so the number of rows is not
        ''' fixed.
        ''' </summary>
        Function GenerateAssumptionsTable(ByRef DR_TBD As ProjectInfoHelper.ProjectInfo2, ByVal TypeOfResults As List(Of Integer)) As String(,)

            ' Rows reach the output in the order they are added here; to move a row in the report,
            ' move its Add call.
            Dim ListOfData As New List(Of ReportPrinting.HeaderText)
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 57532), .Text = TextDecoder.Decode("", 62237)})
            ' PipeTyer keeps this initial text unless the ElseIf branch replaces it; the empty
            ' first branch leaves it unchanged as well.
            Dim PipeTyer As String = TextDecoder.Decode("", 62367)


            If FracEquation = 0 Then

            ElseIf FracEquation = BinaryResources.GetInt(0) Then
                PipeTyer = TextDecoder.Decode("", 57471)
            End If
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60762), .Text = PipeTyer})

            ' Starts with the same text as the BendingNone case, so an OverburdenMode that matches
            ' no case reads the same as BendingNone.
            Dim Overburdens As String = TextDecoder.Decode("", 59800)
            Select Case OverburdenMode
                Case BendingNone
                    Overburdens = TextDecoder.Decode("", 59800)
                Case 1
                    ' The text for this mode and for BendingCurved is assembled from decoded
                    ' pieces, with GeometryHelpers.ConfigTextFour placed between them.
                    Overburdens = TextDecoder.Decode("", 57803) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 58541) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57881)
                Case BendingCurved
                    Overburdens = TextDecoder.Decode("", 61123) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61690) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57881)
            End Select

            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60373), .Text = Overburdens})


            ' The ModeDefault case is empty, so that mode and any unmatched StrengthMode keep this
            ' initial text.
            Dim DS_STRENGTH_CALCULATION As String = TextDecoder.Decode("", 62358)

            Select Case StrengthMode
                Case ModeDefault
                Case ModeAlternate
                    DS_STRENGTH_CALCULATION = TextDecoder.Decode("", 58344)
                Case DoubleDrag
                    DS_STRENGTH_CALCULATION = TextDecoder.Decode("", 62836)

            End Select
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59907), .Text = DS_STRENGTH_CALCULATION})



            ' DS_LOCAL_COND is initialised from the same decode call that supplies the row header
            ' below, so a StageIndex matching neither case shows that text as the value.
            Dim DS_LOCAL_COND = TextDecoder.Decode("", 60683)
            Select Case StageIndex
                Case 0
                    DS_LOCAL_COND = TextDecoder.Decode("", 61354)
                Case BinaryResources.GetInt(0)
                    ' This case appends AllowableFraction, rounded to the stored number of
                    ' decimals, after its label.
                    DS_LOCAL_COND = TextDecoder.Decode("", 63047) & Math.Round(AllowableFraction, BinaryResources.GetInt(2))

            End Select
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60683), .Text = DS_LOCAL_COND})

            ' The header and the text both use GeometryHelpers.ConfigTextNine, and
            ' FluidDensityFactor is rounded before the decoded pieces are appended.
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61122), .Text = Math.Round(FluidDensityFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57975) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 60546)})
            ' DR_TBD.Panel is appended directly after the rounded BoreholeFactor.
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 61231), .Text = Math.Round(BoreholeFactor, BinaryResources.GetInt(2)) & DR_TBD.Panel})
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62580), .Text = Math.Round(FS, BinaryResources.GetInt(2))})


            ' This block and those for PointMode, TopArchingMode, AdhesionMode,
            ' KineticDragCalculationMode and HydrokineticCalcMode add no row at all for an
            ' unmatched mode. The blocks above always add one.
            Select Case ThrustCalcMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60232), .Text = TextDecoder.Decode("", 57790)})
                Case BinaryResources.GetInt(0)
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60232), .Text = TextDecoder.Decode("", 58864)})

            End Select

            Select Case PointMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60623), .Text = TextDecoder.Decode("", 61696)})
                Case BinaryResources.GetInt(0)
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60623), .Text = TextDecoder.Decode("", 61712)})

            End Select

            Select Case TopArchingMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62086), .Text = TextDecoder.Decode("", 60286) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61045)})
                Case BinaryResources.GetInt(0)
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62086), .Text = TextDecoder.Decode("", 61419)})

            End Select

            Select Case AdhesionMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60766), .Text = TextDecoder.Decode("", 60303)})
                Case BinaryResources.GetInt(0)
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60766), .Text = Math.Round(AdhesionPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57782)})

            End Select

            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59275), .Text = Math.Round(DeltaPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59624) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61824)})

            ' Both drag rows use this suffix. Projects whose UnitSystem exceeds the stored code
            ' show DR_TBD.Grade instead of the decoded default.
            Dim DragLoadUnitSymbol As String = TextDecoder.Decode("", 63061)
            If DR_TBD.UnitSystem > BinaryResources.GetInt(0) Then
                DragLoadUnitSymbol = DR_TBD.Grade
            End If
            Select Case KineticDragCalculationMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62480), .Text = TextDecoder.Decode("", 62693)})

                Case BinaryResources.GetInt(0)
                    ' FluidDragResistance is rounded to its own separately stored number of
                    ' decimals.
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62480), .Text = GeometryHelpers.ConfigTextFifteen & TextDecoder.Decode("", 59210) & Math.Round(FluidDragResistance, BinaryResources.GetInt(15)) & DragLoadUnitSymbol})


            End Select

            Select Case HydrokineticCalcMode
                Case 0
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 61347), .Text = TextDecoder.Decode("", 61419)})

                Case BinaryResources.GetInt(0)
                    ' The rounding precision here follows DR_TBD.Style rather than a fixed count.
                    ' Math.Round throws ArgumentOutOfRangeException when the digit count falls
                    ' outside 0 to 15.
                    ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 61347), .Text = TextDecoder.Decode("", 59709) & Math.Round(FluidHydrokineticPressure, DR_TBD.Style + BinaryResources.GetInt(0)) & DragLoadUnitSymbol})

            End Select

            Dim PipeFilling As String = TextDecoder.Decode("", 62693)

            ' The three cases are consecutive codes counted from the same stored base; any other
            ' PipeWeightMethod keeps the initial text.
            Select Case PipeWeightMethod
                Case BinaryResources.GetInt(0)
                    PipeFilling = TextDecoder.Decode("", 57806)
                Case BinaryResources.GetInt(0) + 1
                    PipeFilling = TextDecoder.Decode("", 59062)
                Case BinaryResources.GetInt(0) + 2
                    PipeFilling = Math.Round(PipePercentFilled, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58241)
            End Select
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 61393), .Text = PipeFilling})

            ' CH_UNIT_1 is reused for three unit suffixes. Before each use it is reset and then
            ' swapped by UnitSystem, so each row receives the value set just before it.
            Dim CH_UNIT_1 = TextDecoder.Decode("", 61718)
            If DR_TBD.UnitSystem > BinaryResources.GetInt(0) Then
                CH_UNIT_1 = TextDecoder.Decode("", 61835)
            End If

            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 57808), .Text = Math.Round(MudFlowRate, BinaryResources.GetInt(0)) & CH_UNIT_1})


            CH_UNIT_1 = TextDecoder.Decode("", 61503)
            If DR_TBD.UnitSystem > BinaryResources.GetInt(0) Then
                CH_UNIT_1 = TextDecoder.Decode("", 58632)
            End If
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 61167), .Text = Math.Round(tFluid, BinaryResources.GetInt(0)) & CH_UNIT_1})

            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60692), .Text = Math.Round(FluidViscocity, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 63243)})
            ' This suffix serves both the installation and the operational temperature rows, which
            ' therefore always share a unit.
            CH_UNIT_1 = TextDecoder.Decode("", 60211)
            If DR_TBD.UnitSystem > BinaryResources.GetInt(0) Then
                CH_UNIT_1 = TextDecoder.Decode("", 58838)
            End If
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59095), .Text = Math.Round(InstallationTemperature, BinaryResources.GetInt(0)) & CH_UNIT_1})
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60826), .Text = Math.Round(OperationalTemperature, BinaryResources.GetInt(0)) & CH_UNIT_1})

            ' The temperature-method row appears only when TypeOfResults contains this code. A
            ' TemperatureCalc that matches no case keeps the initial text.
            If TypeOfResults.Contains(BinaryResources.GetInt(1)) Then

                Dim temperatureCalcText = TextDecoder.Decode("", 62693)
                Select Case TemperatureCalc
                    Case BinaryResources.GetInt(0)
                        temperatureCalcText = TextDecoder.Decode("", 62631)
                End Select


                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59473), .Text = temperatureCalcText})
            End If

            ' The settlement row is added only when SettlementMode passes the outer comparison and
            ' also equals the inner case value.
            If SettlementMode > BinaryResources.GetInt(1) Then


                Select Case SettlementMode
                    Case BinaryResources.GetInt(0)


                        ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 58433), .Text = TextDecoder.Decode("", 59088)})


                End Select


            End If

            ' Design life is always listed, rounded, with a decoded suffix.
            ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 60057), .Text = Math.Round(HDPE_DesignLife, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63020)})


            ' The five rows below are added together, and only when TypeOfResults contains this
            ' code. HDPE_InstallTimeHours is shown without rounding.
            If TypeOfResults.Contains(BinaryResources.GetInt(0)) Then
                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 62826), .Text = TextDecoder.Decode("", 57904)})


                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59027), .Text = Math.Round(HDPE_PHIallow_Install, BinaryResources.GetInt(2))})
                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63224), .Text = Math.Round(HDPE_PHIallow_Operational, BinaryResources.GetInt(2))})
                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59269), .Text = HDPE_InstallTimeHours & TextDecoder.Decode("", 59043)})
                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59896), .Text = Math.Round(HDPE_PcFS_Install, BinaryResources.GetInt(2))})
                ListOfData.Add(New ReportPrinting.HeaderText With {.Header = TextDecoder.Decode("", 59983), .Text = Math.Round(HDPE_PcFS_Operation, BinaryResources.GetInt(2))})
            End If
            ' NROWS and the array's second bound are derived from ListOfData.Count, so the table
            ' size follows however many optional rows were added above.
            Dim NROWS = (ListOfData.Count - BinaryResources.GetInt(0))
            Dim MAT_OUTPUT(BinaryResources.GetInt(3) - 1, NROWS + BinaryResources.GetInt(0) - 1) As String
            ' For each copied entry, the header goes into one first-dimension slot and the text
            ' into another, with the list index as the second index. Callers read a row by fixing
            ' the second index.
            For i = BinaryResources.GetInt(1) To NROWS Step BinaryResources.GetInt(0)
                MAT_OUTPUT(BinaryResources.GetInt(1), i) = ListOfData(i).Header
                MAT_OUTPUT(BinaryResources.GetInt(0), i) = ListOfData(i).Text
            Next

            Return MAT_OUTPUT

        End Function


        ''' <summary>
        ''' Fills INST.Ratio at every point of RR from
        ''' SummaryTableBuilder.Calculate_SZ3D_AtPointQuick, evaluated at the point's X and Z and at
        ''' a single vertical coordinate taken from FF.MyWall. The soil code set is filled once for
        ''' IntervalID and reused for every point. sigma_hoop_CEPA_PT later reads INST.Ratio as its
        ''' pressure, so this must run before the CEPA checks.
        ''' </summary>
        Sub CalculateExternalSurchargeDS_DefaultApproach(ByRef RR As StageResult, ByRef IntervalID As Integer, ByRef FF As SummaryTableBuilder.DesignSection, ByRef PR As CountryLookup.ProjectModel, ByVal ComputeLoads As Boolean)

            Dim MyLiveCache = New SoilCodeDefaults.SoilCodeSet

            FF.Return_TempUserCode(IntervalID, MyLiveCache)
            ' z is read once, so every point is evaluated at the same height while only X and Z
            ' vary from point to point.
            Dim z = FF.MyWall(BinaryResources.GetInt(1)).Y
            Dim Rho = 0.0
            Dim QuickFlag As Boolean
            For Each item In RR.Points
                ' Rho is reset for every point, so a point without a qualifying soil index gets
                ' the stored default rather than the previous point's Poisson ratio.
                Rho = BinaryResources.GetDouble(103)

                ' Whenever SoilIndex exceeds the stored code it must be a valid index into
                ' PR.Sleeves; lower indices keep the default.
                If item.SoilIndex > BinaryResources.GetInt(1) Then Rho = PR.Sleeves(item.SoilIndex).PoissonRatio
                item.INST.Ratio = SummaryTableBuilder.Calculate_SZ3D_AtPointQuick(IntervalID, item.Position.X, z, item.Position.Z, Rho, FF, MyLiveCache, QuickFlag, CBool(BinaryResources.GetInt(0)), PR)
            Next

        End Sub




        ''' <summary>
        ''' Turns the displacements in RESULT into bending moments and stresses. The section entry
        ''' found by Interval.UtilitySectionTag supplies the modulus and type; without it, the first
        ''' steel entry's modulus and the default type are used. Case 0 uses one modulus for the
        ''' whole line, while the material case scales each point's moment by the modulus at that
        ''' point's Pull temperature. Both branches add the bending stress |Tilt × Scale / Sxx| to
        ''' INST.Overload and the axial stress to INST.Span, and write the axial force to Axial.
        ''' </summary>
        Sub PerformBendingAnalysis_FEM2D(ByRef RESULT As StageResult, ByRef DR_TBD As ProjectInfoHelper.ProjectInfo2, ByRef PR As CountryLookup.ProjectModel, ByRef Interval As AlignmentModule.Alignment)
            ' Points must exceed the stored minimum count, because each point in the loops below
            ' is paired with neighbours on both sides. With fewer points nothing is changed.
            If RESULT.Points.Count > BinaryResources.GetInt(3) Then
                Dim E_MEASURE As Double = CountryLookup.Project3D.Steel(BinaryResources.GetInt(1)).E

                Dim CONCG = PageCache.Entry.ReturnFromTag(PR.PageEntries, Interval.UtilitySectionTag)
                Dim secttype = BinaryResources.GetInt(1)
                If Not CONCG Is Nothing Then
                    E_MEASURE = CONCG.Section.E
                    secttype = CONCG.TYPE
                End If

                Select Case secttype
                    Case 0
                        ' TOL_1 is the product that CalculateFEMmomentsFromFEMDX_2D multiplies the
                        ' fitted curvature by, so Tilt comes out as a moment; Span enters raised
                        ' to a stored power.
                        Dim TOL_1 = E_MEASURE * DR_TBD.Spacing * CONCG.Section.Ixx * DR_TBD.Span ^ BinaryResources.GetDouble(11)
                        CalculateFEMmomentsFromFEMDX_2D(RESULT, TOL_1)

                        Dim STRAIN_V As Double = BinaryResources.GetDouble(8)
                        For Ixk As Integer = BinaryResources.GetInt(0) To RESULT.Points.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                            ' INST.Overload accumulates, so this bending stress is added on top of
                            ' whatever is already stored there, including anything from an earlier
                            ' call.
                            RESULT.Points(Ixk).INST.Overload += Math.Abs(RESULT.Points(Ixk).Tilt * DR_TBD.Scale / CONCG.Section.Sxx)
                            STRAIN_V = AxialStrainFEM2d(RESULT.Points(Ixk - BinaryResources.GetInt(0)), RESULT.Points(Ixk), RESULT.Points(Ixk + BinaryResources.GetInt(0)))

                            ' The strain is turned into stress with the same modulus and
                            ' DR_TBD.Ratio and added to INST.Span, and Axial is that stress times
                            ' the section area A. Example: strain 0.001, E_MEASURE 200000, Ratio 1
                            ' and A 50 add 200 to INST.Span and give Axial 10000.
                            RESULT.Points(Ixk).INST.Span += STRAIN_V * E_MEASURE * DR_TBD.Ratio
                            RESULT.Points(Ixk).Axial = STRAIN_V * E_MEASURE * DR_TBD.Ratio * CONCG.Section.A

                        Next
                    Case BinaryResources.GetInt(0)
                        Dim IN_ID_1 = MaterialData.Material.ReturnIndexFromTag(PR.Materials, CONCG.Reference)
                        Dim mat = PR.Materials(IN_ID_1).Clone

                        ' Each time is built by adding a duration to Date's default value and
                        ' converting with ToOADate, so the numbers passed on are measured from a
                        ' common origin in OLE Automation day units.
                        Dim SHORT_TERM_DATE As Date = Nothing
                        SHORT_TERM_DATE = SHORT_TERM_DATE.AddYears(BinaryResources.GetInt(54))

                        Dim INST_TIME = SHORT_TERM_DATE.ToOADate
                        Dim SHORT_TERM_INSTALL As Date = Nothing
                        SHORT_TERM_INSTALL = SHORT_TERM_INSTALL.AddHours(HDPE_InstallTimeHours)
                        Dim INSTALL_TIME_DATE_OA = SHORT_TERM_INSTALL.ToOADate
                        Dim ENDDATE As Date = Nothing
                        ENDDATE = ENDDATE.AddYears(HDPE_DesignLife)
                        Dim ENDDATE_OA = ENDDATE.ToOADate


                        ' This runs before any modulus is read from mat, so TOL_1 and the
                        ' per-point moduli below see its effect.
                        mat.GetChangeRatioFromEref(INST_TIME, INSTALL_TIME_DATE_OA)
                        Dim CurrentStrainMin As Double

                        ' The modulus of the TemperaturePoints entry at the stored index is the
                        ' reference for TOL_1, and the loop below rescales each moment from it.
                        Dim TOL_1 = mat.TemperaturePoints(BinaryResources.GetInt(1)).Modulus * DR_TBD.Spacing * CONCG.Section.Ixx * DR_TBD.Span ^ BinaryResources.GetDouble(11)
                        CalculateFEMmomentsFromFEMDX_2D(RESULT, TOL_1)


                        For Ixk As Integer = BinaryResources.GetInt(0) To RESULT.Points.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                            Dim MaterialProperty = mat.ReturnMaterialPointAtTemperature(RESULT.Points(Ixk).Pull)
                            ' Example: a reference modulus of 1000 and a modulus of 800 at the
                            ' point's Pull temperature scale Tilt by 0.8 before it is turned into
                            ' stress.
                            RESULT.Points(Ixk).Tilt *= MaterialProperty.Modulus / mat.TemperaturePoints(BinaryResources.GetInt(1)).Modulus
                            RESULT.Points(Ixk).INST.Overload += Math.Abs(RESULT.Points(Ixk).Tilt * DR_TBD.Scale / CONCG.Section.Sxx)
                            CurrentStrainMin = AxialStrainFEM2d(RESULT.Points(Ixk - BinaryResources.GetInt(0)), RESULT.Points(Ixk), RESULT.Points(Ixk + BinaryResources.GetInt(0)))
                            ' Unlike the case 0 branch, the axial force and stress here use this
                            ' point's temperature-dependent modulus.
                            RESULT.Points(Ixk).Axial = CurrentStrainMin * MaterialProperty.Modulus * DR_TBD.Ratio * CONCG.Section.A
                            RESULT.Points(Ixk).INST.Span += CurrentStrainMin * MaterialProperty.Modulus * DR_TBD.Ratio
                        Next
                End Select


            End If

        End Sub
        Sub SetFEM2D_HDDresults(ByRef RESULTS As List(Of LineResult), ByRef DR_TBD As SummaryTableBuilder.DesignSection, ByRef IntervalIndex As Integer)


        End Sub


    End Class
End Module
