' Computes shaft side-resistance for helical piles along the stress points of a StressPoint
' result. The three SetStressPointDesignShearTexasCone routines share one pattern. First they
' overwrite the unit shaft shear from SPT-based TXDOTpileCap side-shear formulas wherever an SPT
' value exists below the surface. Then they zero every point above the free length Lfree.
' Return_iLfix finds the first point at or beyond Lfree, and the Return_ShaftGEO/Return_ShaftGEoNH
' functions integrate tf_shaft from that point downward. They use a constant perimeter or a
' perimeter at each point for grout, external sections or fins.
' SetZeroShearStressHelicalsAboveGroutPlate removes shaft friction along grouted lengths.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator


        Public Sub SetStressPointDesignShearTexasCone(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As Helical_Analysis_Settings, ByRef tempECHO As String, ByRef HS As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef SPT As SptAnalysis.BoringRecord)
            ' Ground surface elevation for this stage at the pile's X position; depth below
            ' surface for each point is measured from it.
            Dim YSurface As Double = ModMain.Y_Surface(MyN, HP.X, DS.Stages(MyN))
            MyXL.Add_SimpleText("Texas DOT methods used for shaft resistance in conjunction with Texas Cone SPT.")
            MyXL.Add_SimpleText("These will override previous calculations where an SPT value can be obtained.")

            ' The SectionModulus factor of the converter picked for the project's unit system is
            ' the unit factor handed to the side-shear routine.
            Dim ConversionLengthEngSI As UnitConversions.UnitConversion = New UnitConversions.UnitConversion
            ConversionLengthEngSI = ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)
            ' grav is passed to the side-shear routine and is False only for augered-grout
            ' installation.
            Dim grav As Boolean = True
            If HP.PileInstallMethod = PileInstallType.Augered_grout Then grav = False

            Dim i As Integer, th As Double, sptValue As Double
            ' First pass: override the shear at points with positive effective vertical stress
            ' that lie below the surface. For example, YSurface 100 and Z 92 give th 8, which is
            ' looked up in the boring.
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)
                If STRP.SVeff(i) <= 0.0# Then Continue For
                th = YSurface - STRP.Z(i) 'Soil thickness
                If th <= 0.0# Then Continue For
                sptValue = SPT.GetSPTatDepth(th)
                ' A negative SPT means the boring has no value at this depth, so the earlier shear
                ' at this point stays untouched.
                If sptValue < 0.0# Then
                    Continue For
                End If

                STRP.tf_shaft(i) = TXDOTpileCap.SideShearULT(STRP.SL(i), sptValue, ConversionLengthEngSI.SectionModulus, grav, STRP.myXML(i))
                ' The torque and cylinder arrays are kept equal to the new shaft value so later
                ' torque and cylinder checks use the same resistance.
                STRP.tf_shaftForTorque(i) = STRP.tf_shaft(i)
                STRP.tf_cylinder(i) = STRP.tf_shaft(i)
            Next i

            ' Second pass runs after the override so that points inside the free length end with
            ' no shaft or tip resistance, even where SPT data exists.
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)

                If StressPointDistanceFromPileStart(HP, STRP, i) >= HP.Lfree Then Continue For

                STRP.q(i) = 0.0#
                STRP.tf_shaft(i) = 0.0#
                STRP.tf_shaftForTorque(i) = 0.0#
                STRP.tf_cylinder(i) = 0.0#
                STRP.q(i) = 0.0#

            Next
        End Sub


        ''' <summary>
        ''' Same two-pass flow as SetStressPointDesignShearTexasCone, but the side-shear routine
        ''' also receives the RQD at the same depth and the HA.ForceHardShale setting.
        ''' </summary>
        Public Sub SetStressPointDesignShearTexasConeSalman(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As Helical_Analysis_Settings, ByRef tempECHO As String, ByRef HS As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef SPT As SptAnalysis.BoringRecord)
            Dim YSurface As Double = ModMain.Y_Surface(MyN, HP.X, DS.Stages(MyN))
            MyXL.Add_SimpleText("Texas DOT method, modified by Salman 2021 used for shaft resistance in conjunction with Texas Cone SPT.")
            MyXL.Add_SimpleText("These will override previous calculations where an SPT value can be obtained.")

            Dim ConversionLengthEngSI As UnitConversions.UnitConversion = New UnitConversions.UnitConversion
            ConversionLengthEngSI = ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)
            Dim grav As Boolean = True
            If HP.PileInstallMethod = PileInstallType.Augered_grout Then grav = False

            Dim i As Integer, th As Double, sptValue As Double, RQDvalue As Double
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)
                If STRP.SVeff(i) <= 0.0# Then Continue For
                th = YSurface - STRP.Z(i) 'Soil thickness
                If th <= 0.0# Then Continue For
                sptValue = SPT.GetSPTatDepth(th)
                If sptValue < 0.0# Then
                    Continue For
                End If

                RQDvalue = -1.0#
                ' RQD is read at the same soil thickness th used for the SPT lookup; whatever the
                ' boring returns is passed on unchanged.
                RQDvalue = SPT.GetRQDatDepth(th)

                STRP.tf_shaft(i) = TXDOTpileCap.SideShearULT_Salman(STRP.SL(i), sptValue, ConversionLengthEngSI.SectionModulus, grav, STRP.myXML(i), RQDvalue, HA.ForceHardShale)
                STRP.tf_shaftForTorque(i) = STRP.tf_shaft(i)
                STRP.tf_cylinder(i) = STRP.tf_shaft(i)
            Next i


            ' Zero all resistance above Lfree after the override, as in the plain method.
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)

                If StressPointDistanceFromPileStart(HP, STRP, i) >= HP.Lfree Then Continue For

                STRP.q(i) = 0.0#
                STRP.tf_shaft(i) = 0.0#
                STRP.tf_shaftForTorque(i) = 0.0#
                STRP.tf_cylinder(i) = 0.0#
                STRP.q(i) = 0.0#

            Next
        End Sub


        ''' <summary>
        ''' Variant that also passes REC, the rock-qu and TCP-limit settings and the project info to
        ''' the side-shear routine. It keeps the earlier shaft value when that routine returns a
        ''' negative result.
        ''' </summary>
        Public Sub SetStressPointDesignShearTexasConeSalman2024(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As Helical_Analysis_Settings, ByRef tempECHO As String, ByRef HS As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef SPT As SptAnalysis.BoringRecord)
            Dim YSurface As Double = ModMain.Y_Surface(MyN, HP.X, DS.Stages(MyN))
            MyXL.Add_SimpleText("Texas DOT method, modified by Salman 2021 used for shaft resistance in conjunction with Texas Cone SPT.")
            MyXL.Add_SimpleText("These will override previous calculations where an SPT value can be obtained.")

            Dim ConversionLengthEngSI As UnitConversions.UnitConversion = New UnitConversions.UnitConversion
            ConversionLengthEngSI = ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)
            Dim grav As Boolean = True
            If HP.PileInstallMethod = PileInstallType.Augered_grout Then grav = False

            Dim i As Integer, th As Double, sptValue As Double, RQDvalue As Double, RECvalue As Double
            Dim Ult_shear_tempResult As Double
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)
                If STRP.SVeff(i) <= 0.0# Then Continue For
                th = YSurface - STRP.Z(i) 'Soil thickness
                If th <= 0.0# Then Continue For
                sptValue = SPT.GetSPTatDepth(th)
                If sptValue < 0.0# Then
                    Continue For
                End If

                RQDvalue = -1.0#
                RQDvalue = SPT.GetRQDatDepth(th)
                ' REC is looked up at the same depth as SPT and RQD.
                RECvalue = SPT.GetRECatDepth(th)

                Ult_shear_tempResult = TXDOTpileCap.SideShearULT_Salman2024(STRP.SL(i), sptValue, ConversionLengthEngSI.SectionModulus, grav, STRP.myXML(i), RQDvalue, RECvalue, HA.SalmanUseRockQU, DS.ProjectInfo, HA.SalmanDontLimitTCPto2INCH)
                ' A negative result leaves tf_shaft as it was. The torque and cylinder arrays
                ' below are still copied from tf_shaft, so all three stay in step in either case.
                If Ult_shear_tempResult >= 0.0# Then
                    STRP.tf_shaft(i) = Ult_shear_tempResult
                End If
                STRP.tf_shaftForTorque(i) = STRP.tf_shaft(i)
                STRP.tf_cylinder(i) = STRP.tf_shaft(i)
            Next i


            ' Free-length zeroing, identical to the other two variants.
            For i = 0 To STRP.tf_shaft.GetUpperBound(0)

                If StressPointDistanceFromPileStart(HP, STRP, i) >= HP.Lfree Then Continue For

                STRP.q(i) = 0.0#
                STRP.tf_shaft(i) = 0.0#
                STRP.tf_shaftForTorque(i) = 0.0#
                STRP.tf_cylinder(i) = 0.0#
                STRP.q(i) = 0.0#

            Next
        End Sub


        ''' <summary>
        ''' Only grouted shafts are affected. Points whose distance from the pile start does not
        ''' exceed MaxLength lose their shaft and torque shear; tf_cylinder is left as is.
        ''' </summary>
        Public Sub SetZeroShearStressHelicalsAboveGroutPlate(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile)
            If HP.ShaftIsGrouted = False Then Exit Sub
            Dim N As Integer = STRP.X.GetUpperBound(0)
            ' Without a grout length limit, MaxLength spans the whole pile (Lfree + Lfix), so
            ' every point is zeroed.
            Dim MaxLength As Double = HP.Lfree + HP.Lfix

            If HP.ShaftGroutLimitLength Then
                Dim UB As Integer = HP.MyPlates.GetUpperBound(0)
                ' With a limit, MaxLength is the straight 3D distance from the pile head to the
                ' last plate minus ShaftGrout_Offset. For example, a last plate 10 from the head
                ' with offset 1 clears points up to 9. MyPlates must hold at least one plate here.
                MaxLength = Math.Sqrt((HP.X - HP.MyPlates(UB).X) ^ 2 + (HP.Z - HP.MyPlates(UB).Z) ^ 2 + (HP.Y - HP.MyPlates(UB).Y) ^ 2) - HP.ShaftGrout_Offset
            End If

            For i = 0 To N
                If StressPointDistanceFromPileStart(HP, STRP, i) > MaxLength Then Continue For
                STRP.tf_shaft(i) = 0.0#
                STRP.tf_shaftForTorque(i) = 0.0#
            Next

        End Sub


        ''' <summary>
        ''' Returns the index of the first stress point at or beyond Lfree. If none qualifies, the
        ''' function returns the Integer default 0.
        ''' </summary>
        Public Function Return_iLfix(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile) As Integer
            Dim count As Integer
            For count = 0 To SP.X.GetUpperBound(0)
                ' Both sides are rounded to 4 decimals so that floating noise, e.g. 4.99999999
                ' against 5.0, still matches the point placed at Lfree.
                If Math.Round(StressPointDistanceFromPileStart(HP, SP, count), 4) >= Math.Round(HP.Lfree, 4) Then
                    Return_iLfix = count
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Integrates shaft resistance for non-helical sections from the Lfix index to the pile
        ''' end. Each segment adds length × mean tf_shaft × mean perimeter. For example, Dlen 0.5,
        ''' tf 10 and 20, and perimeters 0.4 and 0.6 give 0.5 × 15 × 0.5 = 3.75.
        ''' </summary>
        Public Function Return_ShaftGEoNH(ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile) As Double
            Dim i As Integer = Return_iLfix(SP, HP)

            Dim D As Double = ModMain.NonHelicalSections(HP.Li(0).NonHelicalIndex).GetD * DS.ProjectInfo.ConvDX
            ' The starting perimeter comes from the first section in Li; each loop step then
            ' carries the previous point's perimeter forward in PER.
            Dim PER As Double = ModMain.NonHelicalSections(HP.Li(0).NonHelicalIndex).getPerimeter * DS.ProjectInfo.ConvDX
            Dim SHAFT_GEO As Double = 0.0#
            Dim Dlen As Double
            Dim PERn As Double
            ' Without fins, the perimeter at each point depends only on the Li section containing
            ' it.
            If HP.MyFins.Count = 0 Then
                For count = i + 1 To SP.X.GetUpperBound(0)
                    Dim Lphalf As Double = StressPointDistanceFromStart(count, SP)

                    Dim JJ As Integer, jjj As Integer
                    ' Find the Li section that contains this point's distance from the start; the
                    ' GoTo leaves the search at the first match.
                    For jjj = 1 To HP.Li.Count
                        Dim IDxI As Integer = jjj - 1
                        If HP.Li(IDxI).isWithIn(Lphalf) Then
                            JJ = IDxI
                            GoTo liGood
                        End If
                    Next jjj
liGood:
                    ' Fraction of the way through the section, used to interpolate between this
                    ' section and the previous one when the section is marked IsTampered.
                    Dim ff As Single = (Lphalf - HP.Li(JJ).Li) / HP.Li(JJ).dL 'fraction to go for the diameter
                    D = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getD * DS.ProjectInfo.ConvDX
                    PERn = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getPerimeter * DS.ProjectInfo.ConvDX
                    If HP.Li(JJ).IsTampered Then
                        D = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getD(ff, HP.Li(JJ).PreviousSection, True) * DS.ProjectInfo.ConvDX
                        PERn = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getPerimeter(ff, HP.Li(JJ).PreviousSection, True) * DS.ProjectInfo.ConvDX
                    End If

                    Dlen = StressPointDistanceFromNodes(count - 1, count, SP)
                    ' Trapezoidal segment between count-1 and count: both the shear and the
                    ' perimeter are averaged over the two end points.
                    Dim GEO_n As Double = Dlen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5 * (PER + PERn) * 0.5
                    SHAFT_GEO = SHAFT_GEO + GEO_n
                    PER = PERn
                Next count

            Else
                ' With fins, collect the fin configurations and their start lengths as parallel
                ' lists. Fins whose tag has no configuration, or whose start length is negative,
                ' are skipped so the two lists stay aligned.
                Dim LSTARTF As List(Of Double) = New List(Of Double)

                'get the length of the pile
                Dim LPILE As Double = HP.GetLength
                Dim MyHFINS As New List(Of PileFinModule.PileFinConfiguration)
                For Each ff In HP.MyFins

                    'find the relevant config
                    Dim IDXCF As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, ff.ConfigTag)
                    If IDXCF < 0 Then Continue For
                    Dim LS As Double = ff.GetLstart(LPILE, 0.0#)
                    If LS < 0 Then Continue For
                    LSTARTF.Add(LS)
                    ' A clone of the project configuration is stored rather than the shared entry.
                    MyHFINS.Add(MOD_3D_Project.Project3D.PileFinConfigs(IDXCF).Clone(False))
                Next

                ' The seed perimeter is adjusted for fins at the point just above the first
                ' segment, clamped to index 0.
                If SP.D_FINS(System.Math.Max(i - 1, 0)) > 0.0# Then
                    PER = GetPerimeterForDfinsNH(PER, LSTARTF, MyHFINS, DS.ProjectInfo, SP, System.Math.Max(i - 1, 0))
                End If


                For count = i + 1 To SP.X.GetUpperBound(0)
                    Dim Lphalf As Double = StressPointDistanceFromStart(count, SP)
                    Dim JJ As Integer, jjj As Integer
                    For jjj = 1 To HP.Li.Count
                        Dim IDxI As Integer = jjj - 1
                        If HP.Li(IDxI).isWithIn(Lphalf) Then
                            JJ = IDxI
                            GoTo liGoodA
                        End If
                    Next jjj

liGoodA:
                    Dim ff As Single = (Lphalf - HP.Li(JJ).Li) / HP.Li(JJ).dL 'fraction to go for the diameter
                    D = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getD * DS.ProjectInfo.ConvDX
                    PERn = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getPerimeter * DS.ProjectInfo.ConvDX
                    If HP.Li(JJ).IsTampered Then
                        D = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getD(ff, HP.Li(JJ).PreviousSection, True) * DS.ProjectInfo.ConvDX
                        PERn = ModMain.NonHelicalSections(HP.Li(JJ).NonHelicalIndex).getPerimeter(ff, HP.Li(JJ).PreviousSection, True) * DS.ProjectInfo.ConvDX
                    End If

                    'here recalculate for the fins is present
                    If SP.D_FINS(count) > 0.0# Then
                        ' Where a fin dimension exists at this point, the section perimeter is
                        ' replaced by the fin-aware perimeter.
                        PERn = GetPerimeterForDfinsNH(PERn, LSTARTF, MyHFINS, DS.ProjectInfo, SP, count)
                    End If
                    ' Only this branch writes the perimeter used at each point back to SP.PER.
                    SP.PER(count) = PERn

                    Dlen = StressPointDistanceFromNodes(count - 1, count, SP)
                    Dim GEO_n As Double = Dlen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5 * (PER + PERn) * 0.5
                    SHAFT_GEO = SHAFT_GEO + GEO_n
                    PER = PERn
                Next count
            End If
            Return SHAFT_GEO
        End Function


        ''' <summary>
        ''' Finds the fin configuration covering the point's length along the pile and that fin's
        ''' dimension there. It then compares the perimeter enclosing the fins with the perimeter
        ''' that follows around them.
        ''' </summary>
        Public Function GetPerimeterForDfinsNH(ByRef MyPER As Double, ByRef LSTARTF As List(Of Double), ByRef MyFINS As List(Of PileFinModule.PileFinConfiguration), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer)

            Dim LAT As Double = StressPointDistanceFromStart(i, SP)

            ' LSTARTF and MyFINS must be the parallel lists built in Return_ShaftGEoNH, since the
            ' same index is used in both.
            Dim IDxCFG As Integer = PileFinModule.PileFinConfiguration.ReturnFinConfigIndexAtLength(LSTARTF, MyFINS, LAT, MyI)
            Dim Dfin As Double = MyFINS(IDxCFG).ReturnFinAtDepth(LAT, MyI.ConvLD, LSTARTF(IDxCFG), True)

            Dim PEROUTZ As Double = MyFINS(IDxCFG).ReturnPerimeterFullNH(MyPER, Dfin, MyI)
            Dim PERINZ As Double = MyFINS(IDxCFG).ReturnPerimeterArroundFinsNH(MyPER, Dfin, MyI)
            ' Return the lessor of the two
            Return Math.Min(PEROUTZ, PERINZ)

        End Function


        ''' <summary>
        ''' Integrates tf_shaft times perimeter from the Lfix index to the end of a helical anchor
        ''' shaft. A single constant perimeter is used unless the grout length is limited, an
        ''' external pipe or RC is present, or a fin configuration is found.
        ''' </summary>
        Public Function Return_ShaftGEO(ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile) As Double
            Dim Dp As Double = H.Dp * DS.ProjectInfo.ConvDX
            Dim Perimeter As Double = Dp * Math.PI * DS.ProjectInfo.ConvDX
            Dim PerimeterCirc As Double = Dp * Math.PI
            ' A SectionType other than 0 uses the user-given perimeter instead of the circular
            ' one.
            If H.SectionType <> 0 Then
                Perimeter = H.PerimeterUser * DS.ProjectInfo.ConvDX
            End If
            Dim defualMethod As Boolean = True
            If HP.ShaftIsGrouted Then
                If HP.ShaftGroutLimitLength Then
                    defualMethod = False
                End If
            End If
            If H.HasExternalPipe Then defualMethod = False
            If H.HasExternalRC Then defualMethod = False
            Dim FinCONdx As Integer = -1
            If H.HasFins Then
                FinCONdx = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                If FinCONdx >= 0 Then defualMethod = False
            End If

            Dim geo_N As Double
            Dim tempGEO As Double
            Dim count As Integer
            Dim i As Integer = Return_iLfix(SP, HP)


            If defualMethod Then
                If HP.ShaftIsGrouted Then
                    ' For a grouted shaft, the larger of the shaft and grout diameters sets the
                    ' circumference.
                    Dp = Math.Max(Dp, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                    PerimeterCirc = Dp * Math.PI
                Else
                    If H.SectionType <> 0 Then
                        PerimeterCirc = Perimeter
                    End If
                End If
                For count = i + 1 To SP.X.GetUpperBound(0)
                    Dim DLen As Double = StressPointDistanceFromNodes(count - 1, count, SP)
                    ' Trapezoidal shear integral only; the constant perimeter is applied once to
                    ' the sum on return.
                    geo_N = DLen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5
                    tempGEO = tempGEO + geo_N
                Next
                Return tempGEO * PerimeterCirc
            Else

                Dim PerZ As Double = 0
                Dim PerimeterZk As Double
                Dim DLen As Double
                Dim MyCONFIG As PileFinModule.PileFinConfiguration = Nothing
                If FinCONdx >= 0 Then MyCONFIG = MOD_3D_Project.Project3D.PileFinConfigs(FinCONdx)

                ' Per-point perimeters come from Return_ShaftGroutPerimeterAtPoint, and the
                ' running value is seeded with the perimeter at point 0.
                PerimeterZk = Return_ShaftGroutPerimeterAtPoint(SP, 0, H, DS, HP, MyCONFIG)
                For count = i + 1 To SP.X.GetUpperBound(0)
                    PerZ = Return_ShaftGroutPerimeterAtPoint(SP, count, H, DS, HP, MyCONFIG)


                    DLen = StressPointDistanceFromNodes(count - 1, count, SP)
                    ' Each segment averages the perimeters at its two ends, so the perimeter
                    ' varies along the shaft.
                    geo_N = DLen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5 * (PerZ + PerimeterZk) / 2.0#
                    PerimeterZk = PerZ
                    tempGEO = tempGEO + geo_N
                Next

                Return tempGEO
            End If

        End Function

        ''' <summary>
        ''' Same as the other overload, except that integration stops at the first point farther
        ''' than Llimit from the start. Fins change the method only when OptConsiderFINS is True.
        ''' </summary>
        Public Function Return_ShaftGEO(ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile, ByRef Llimit As Double, ByVal OptConsiderFINS As Boolean) As Double
            Dim Dp As Double = H.Dp * DS.ProjectInfo.ConvDX
            Dim Perimeter As Double = Dp * Math.PI * DS.ProjectInfo.ConvDX
            Dim PerimeterCirc As Double = Dp * Math.PI
            If H.SectionType <> 0 Then
                Perimeter = H.PerimeterUser * DS.ProjectInfo.ConvDX
            End If
            Dim defualMethod As Boolean = True
            If HP.ShaftIsGrouted Then
                If HP.ShaftGroutLimitLength Then
                    defualMethod = False
                End If
            End If
            If H.HasExternalPipe Then defualMethod = False
            If H.HasExternalRC Then defualMethod = False
            Dim FinCONdx As Integer = -1
            Dim MyCONFIG As PileFinModule.PileFinConfiguration = Nothing
            ' When OptConsiderFINS is False, any fins are ignored and MyCONFIG stays Nothing.
            If OptConsiderFINS Then
                If H.HasFins Then
                    FinCONdx = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                    If FinCONdx >= 0 Then
                        defualMethod = False
                        MyCONFIG = MOD_3D_Project.Project3D.PileFinConfigs(FinCONdx)
                    End If
                End If
            End If

            Dim geo_N As Double
            Dim tempGEO As Double
            Dim count As Integer
            Dim i As Integer = Return_iLfix(SP, HP)


            If defualMethod Then
                If HP.ShaftIsGrouted Then
                    Dp = Math.Max(Dp, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                    PerimeterCirc = Dp * Math.PI
                Else
                    If H.SectionType <> 0 Then
                        PerimeterCirc = Perimeter
                    End If
                End If
                For count = i + 1 To SP.X.GetUpperBound(0)
                    ' Exit at the first point beyond Llimit; a segment that Llimit cuts partway is
                    ' left out entirely.
                    If StressPointDistanceFromStart(count, SP) > Llimit Then Exit For
                    Dim DLen As Double = StressPointDistanceFromNodes(count - 1, count, SP)
                    geo_N = DLen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5
                    tempGEO = tempGEO + geo_N
                Next
                Return tempGEO * PerimeterCirc
            Else


                Dim PerZ As Double
                Dim PerimeterZk As Double
                Dim DLen As Double

                ' The two loops below differ only in whether a fin configuration is passed to the
                ' perimeter lookup.
                If MyCONFIG Is Nothing Then
                    PerimeterZk = Return_ShaftGroutPerimeterAtPoint(SP, 0, H, DS, HP, Nothing)
                    For count = i + 1 To SP.X.GetUpperBound(0)
                        ' Jumping to FinHere returns the sum gathered so far, the same as
                        ' finishing the loop.
                        If StressPointDistanceFromStart(count, SP) > Llimit Then GoTo FinHere
                        PerZ = Return_ShaftGroutPerimeterAtPoint(SP, count, H, DS, HP, Nothing)

                        DLen = StressPointDistanceFromNodes(count - 1, count, SP)
                        geo_N = DLen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5 * (PerZ + PerimeterZk) / 2.0#
                        PerimeterZk = PerZ
                        tempGEO = tempGEO + geo_N
                    Next
                Else
                    PerimeterZk = Return_ShaftGroutPerimeterAtPoint(SP, 0, H, DS, HP, MyCONFIG)
                    For count = i + 1 To SP.X.GetUpperBound(0)
                        If StressPointDistanceFromStart(count, SP) > Llimit Then GoTo FinHere
                        PerZ = Return_ShaftGroutPerimeterAtPoint(SP, count, H, DS, HP, MyCONFIG)

                        DLen = StressPointDistanceFromNodes(count - 1, count, SP)
                        geo_N = DLen * (SP.tf_shaft(count) + SP.tf_shaft(count - 1)) * 0.5 * (PerZ + PerimeterZk) / 2.0#
                        PerimeterZk = PerZ
                        tempGEO = tempGEO + geo_N
                    Next
                End If

                ' Reached when every point lies within Llimit.
                Return tempGEO
FinHere:
                Return tempGEO
            End If

        End Function

    End Class

End Module
