' Works out structural axial capacities for the pile sections of a helical or non-helical pile and
' checks them against the analysed axial forces. It also rewrites stress-point soil parameters
' from an SPT boring record. CalculatePcapOnStressPoints fills each stress point's Pcap. For most
' segments it copies a per-segment value from capVal; for segments flagged IsTampered it
' recomputes the capacity with the steel or concrete/timber functions at the point's position.
' PerformSTRcheckMOBILIZED then reads those Pcap values against Paxial and PaxialBot to get the
' governing utilisation. The capacity functions also write each step as text into the MyXML report
' builder passed to them.
Option Strict Off
Option Explicit On

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        ' Helical_Pile.PileInstallMethod codes; numbered in the order ReturnPileConcreteType lists them
        ' (the wizard's concrete CFA pile sets 1).
        Private Enum InstallMethod
            PRECAST = 0
            PileBIO_CFA = 1
            HELICAL = 2
            EXTERNAL_CASING = 3
            PileBIO_CFA_EXT_CASING = 4
            HYBRID = 5
        End Enum

        ''' <summary>
        ''' Returns the steel capacity FY·A·ConvFY, and for LoadType &gt;= 0 it also adds internal
        ''' and external concrete capacity. Negative LoadType gives steel only. For example, A=1000,
        ''' FY=300 and ConvFY=0.001 give 300 for steel; adding internal concrete of 200 and external
        ''' of 0 returns 500.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcodeSteel(ByRef SP As MOD_Helical.Helical_Pile,
                                                          ByRef LoadType As Integer,
                                                          ByRef C As BuildingCodeTables.CodeSet,
                                                          ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef BM As SteelBeamXml.SteelBeamSection,
                                                          ByRef OptBeamIsInt As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                          A_Conc_Int As Double, A_Conc_Ext As Double, Fc As Double, ByRef IsConfinedInRockB As Boolean) As Double

#Region "Program"

            '*****************************************
            ' SEE REFERENCE: Pile IFU V2 ENG_LR_X_V2.pdf
            '*****************************************
            Dim MainSteelCodeId As Integer = 2 : If OptBeamIsInt Then MainSteelCodeId = 1
            ' Despite the E prefix, these hold design concrete stresses returned by
            ' ReturnDesignFy_Material, not moduli.
            Dim E_EXT As Double, E_INT As Double


            MyXML.Add_SimpleText("Calculate axial structural pile capacity per " & C.CodeName)

            Dim t, Area As Double
            t = BM.D ' Pile Diameter used for lambda factor
            ' MainSteelCodeId (1 for an internal beam, 2 otherwise) is the material id that
            ' selects the steel design stress; the call also writes its own lines into MyXML.
            Dim FY As Double = C.ReturnDesignFy_Material(LoadType, MyI, BM.Fy, SP, t, MainSteelCodeId, False, "f", "y.ext", MyXML)
            Area = BM.A

            ' The function name doubles as the running result: it holds the steel-only value here
            ' and is increased by the concrete capacity later in the compression branch.
            AxialCapacityWithPileSTRcodeSteel = FY * Area * MyI.ConvFY

            ' Rounding uses the project's RoundA/RoundF only for the report; the returned capacity
            ' stays unrounded.
            MyXML.Add_SimpleEqual("Steel area A", "st", System.Math.Round(Area, MyI.RoundA), MyI.UnitA)
            MyXML.Add_SimpleEqual("Design steel stress f", "y.des", System.Math.Round(FY, MyI.RoundF), MyI.UnitFy)

            ' The sign of LoadType picks the case: zero or positive is compression, where concrete
            ' contributes, and negative is tension, reported as steel only.
            If LoadType >= 0 Then
                MyXML.Add_TwoParameterMultiply("Steel section capacity R", "STR.STL", "A", "st", "f", "y.des", System.Math.Round(AxialCapacityWithPileSTRcodeSteel, MyI.RoundF), MyI.UnitF)


#Region "Estimate concrete capacity"

                ' Material ids 8 (default) and 7 (confined by rock) match the PileConcreteType
                ' codes ReturnPileConcreteType returns for unconfined and rock-confined concrete.
                Dim ConfinedBar As Integer = 8
                If IsConfinedInRockB Then
                    MyXML.Add_SimpleText("External concrete is confined by rock.")
                    ConfinedBar = 7
                End If

                ' Internal concrete always uses material id 6, whether or not the pile is in rock;
                ' only the external stress depends on IsConfinedInRockB.
                E_INT = C.ReturnDesignFy_Material(LoadType, MyI, Fc, SP, t, 6, False, "f", "c.int", MyXML)
                E_EXT = C.ReturnDesignFy_Material(LoadType, MyI, Fc, SP, t, ConfinedBar, False, "f", "c.ext", MyXML)

                Dim AxialCapacity_INT As Double = A_Conc_Int * E_INT * MyI.ConvFY
                MyXML.Add_SimpleEqual("Internal concrete A", "conc.int", System.Math.Round(A_Conc_Int, MyI.RoundA), MyI.UnitA)
                MyXML.Add_SimpleEqual("Design conc. stress f", "c.des.int", System.Math.Round(E_INT, MyI.RoundF), MyI.UnitFy)
                MyXML.Add_TwoParameterMultiply("Concrete area capacity R", "STR.CONC.INT", "A", "conc.int", "f", "c.des.int", System.Math.Round(AxialCapacity_INT, MyI.RoundF), MyI.UnitF)

                Dim AxialCapacity_EXT As Double
                ' A negative external area skips this block, so AxialCapacity_EXT keeps its
                ' default of 0 and the total is internal concrete only. A zero area is still
                ' reported, with zero capacity.
                If A_Conc_Ext >= 0 Then
                    AxialCapacity_EXT = A_Conc_Ext * E_EXT * MyI.ConvFY
                    MyXML.Add_SimpleEqual("External concrete A", "conc.ext", System.Math.Round(A_Conc_Ext, MyI.RoundA), MyI.UnitA)
                    MyXML.Add_SimpleEqual("Design conc. stress f", "c.des.ext", System.Math.Round(E_EXT, MyI.RoundF), MyI.UnitFy)
                    MyXML.Add_TwoParameterMultiply("Concrete area capacity R", "STR.CONC.EXT", "A", "conc.ext", "f", "c.des.ext", System.Math.Round(AxialCapacity_EXT, MyI.RoundF), MyI.UnitF)

                End If

                Dim CapConc As Double = AxialCapacity_EXT + AxialCapacity_INT
                MyXML.Add_TwoParameterAdd("Total concrete capacity R", "STR.CONC", "R", "STR.CONC.INT", "R", "STR.CONC.EXT", System.Math.Round(CapConc, MyI.RoundF), MyI.UnitF & " total compression.")
                ' Example: steel 300 plus concrete 200 (internal) + 0 (external) gives a total
                ' section capacity of 500.
                AxialCapacityWithPileSTRcodeSteel = AxialCapacityWithPileSTRcodeSteel + CapConc
                MyXML.Add_TwoParameterAdd("Total section capacity R", "STR.TOT", "R", "STR.CONC", "R", "STR.STL", System.Math.Round(AxialCapacityWithPileSTRcodeSteel, MyI.RoundF), MyI.UnitF & " total compression.")

#End Region

            Else
                ' Tension report line; the value returned is the unchanged steel capacity
                ' FY·A·ConvFY.
                MyXML.Add_TwoParameterMultiply("Steel section capacity R", "STR.STL", "A", "st", "f", "y.des", System.Math.Round(AxialCapacityWithPileSTRcodeSteel, MyI.RoundF), MyI.UnitF & " steel only, tension.")
            End If


#End Region

        End Function

        ''' <summary>
        ''' Ultimate structural capacity of a non-helical pile. AxialCapacityUltStructuralCodes is
        ''' evaluated for the section of every segment in SP.Li, with no factor of safety (False,
        ''' 1.0), and the smallest result governs. Example: segment capacities 500, 320 and 410
        ''' return 320.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH_ULT(ByRef SP As MOD_Helical.Helical_Pile,
                                              ByRef LoadType As Integer,
                                              ByRef C As ConcreteCodeDefaults.ConcreteCode,
                                              ByRef S As SteelCodes.SteelCode,
                                              ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                              ByRef TD As MOD_TimberDesign.TimberDesignCode) As Double

            Dim RES As New List(Of Double)
            With SP
                For z = 1 To .Li.Count
                    ' Segments are read zero-based (z - 1); each segment's NonHelicalIndex picks
                    ' its section from ModMain.NonHelicalSections.
                    RES.Add(AxialCapacityUltStructuralCodes(SP, ModMain.NonHelicalSections(.Li(z - 1).NonHelicalIndex), LoadType, C, S, MyI, TD, False, 1.0, False, 0, 0.0F))
                Next
            End With

            ' SP.Li must hold at least one segment; with none, RES(0) throws
            ' ArgumentOutOfRangeException.
            AxialCapacityWithPileSTRcode_NH_ULT = RES(0)
            For z = 2 To RES.Count
                AxialCapacityWithPileSTRcode_NH_ULT = System.Math.Min(AxialCapacityWithPileSTRcode_NH_ULT, RES(z - 1))
            Next


        End Function

        ''' <summary>
        ''' Same as the ultimate version, except that OptUseFS and FS are passed through, so each
        ''' segment capacity may be reduced by the factor of safety before the minimum is taken.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH_DES(ByRef SP As MOD_Helical.Helical_Pile,
                                              ByRef LoadType As Integer,
                                              ByRef C As ConcreteCodeDefaults.ConcreteCode,
                                              ByRef S As SteelCodes.SteelCode,
                                              ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                              ByRef TD As MOD_TimberDesign.TimberDesignCode,
                                              ByRef OptUseFS As Boolean, ByRef FS As Double) As Double

            Dim RES As New List(Of Double)
            With SP
                For z = 1 To .Li.Count
                    RES.Add(AxialCapacityUltStructuralCodes(SP, ModMain.NonHelicalSections(.Li(z - 1).NonHelicalIndex), LoadType, C, S, MyI, TD, OptUseFS, FS, False, 0, 0.0F))
                Next
            End With

            AxialCapacityWithPileSTRcode_NH_DES = RES(0)
            For z = 2 To RES.Count
                AxialCapacityWithPileSTRcode_NH_DES = System.Math.Min(AxialCapacityWithPileSTRcode_NH_DES, RES(z - 1))
            Next


        End Function

        ''' <summary>
        ''' Longitudinal reinforcement ratio in percent, 100·Ast/Ac. NH is late-bound (Option Strict
        ''' Off), so it must expose SectionType and getConcreteSection. Example: Ast=2000 and
        ''' Ac=100000 give 2.0.
        ''' </summary>
        Public Shared Function ReturnReinforcementPercent(ByRef NH As Object) As Double

            Dim Ast As Double, Ac As Double

            ' Section types 3 and 4 return the sentinel -1, and callers must treat a negative
            ' value as "no ratio".
            If NH.SectionType = 3 Then
                Return -1 ' Unknown No limiting values defined
            ElseIf NH.SectionType = 4 Then
                Return -1 ' Unknown No limiting values defined
            Else
                Dim tcsec As New ConcreteSection(1)
                tcsec = NH.getConcreteSection
                Ast = tcsec.ReturnTotalLongBarArea
                Ac = tcsec.ReturnGrossConcreteArea(Ast)

            End If

            ' These are Double operands, so Ac = 0 gives Infinity, or NaN when Ast is also 0,
            ' rather than an exception.
            ReturnReinforcementPercent = 100 * Ast / Ac

        End Function

        ''' <summary>
        ''' Maps the install method, precast type, rock confinement and external casing to the
        ''' concrete-type code. Codes 6, 7 and 8 are the same ids AxialCapacityWithPileSTRcodeSteel
        ''' passes as concrete materials.
        ''' </summary>
        Public Function ReturnPileConcreteType(ByRef IsConfinedByRock As Boolean, ByRef CSEC As SectionModule.ConcreteSection, ByRef SP As MOD_Helical.Helical_Pile) As Integer
            Dim PileConcreteType As Integer = 0
            Select Case SP.PileInstallMethod
                Case InstallMethod.PRECAST
                    ' A PrecastTypeDriven value other than 0 or 1, or an install method outside
                    ' the enum, leaves the result at 0.
                    Select Case SP.PrecastTypeDriven
                        Case 0 'driven_pile
                            PileConcreteType = 4 'EmbededCIP_Unknown
                        Case 1
                            PileConcreteType = 5 'EmbededCIP_NoWater_Confined
                    End Select
                Case InstallMethod.PileBIO_CFA
                    ' For CFA, helical and externally cased piles, rock confinement is checked
                    ' first, so a cased pile in rock still gets 7; casing gives 6 only when the
                    ' pile is not confined.
                    If IsConfinedByRock Then
                        PileConcreteType = 7 '# conc_P.EmbededCIP_NoWater_Confined
                    Else
                        PileConcreteType = 8 ' conc_P.EmbededCIP_NoWater_Unknown
                        If CSEC.HasExternalCasing Then PileConcreteType = 6 '# conc_P.EmbededCIP_NoWater_ExtCasing
                    End If
                Case InstallMethod.HELICAL
                    If IsConfinedByRock Then
                        PileConcreteType = 7 ' conc_P.EmbededCIP_NoWater_Confined Helical piles in "Rock" is TCR and have pl and pr
                    Else
                        PileConcreteType = 8 ' conc_P.EmbededCIP_NoWater_Unknown
                        If CSEC.HasExternalCasing Then PileConcreteType = 6 ' conc_P.EmbededCIP_NoWater_ExtCasing
                    End If
                Case InstallMethod.EXTERNAL_CASING
                    If IsConfinedByRock Then
                        PileConcreteType = 7 '# conc_P.EmbededCIP_NoWater_Confined
                    Else
                        PileConcreteType = 8 ' conc_P.EmbededCIP_NoWater_Unknown
                        If CSEC.HasExternalCasing Then PileConcreteType = 6 '# conc_P.EmbededCIP_NoWater_ExtCasing
                    End If
                Case InstallMethod.PileBIO_CFA_EXT_CASING
                    ' CFA with external casing and hybrid piles always get 8, whatever the
                    ' confinement or casing.
                    PileConcreteType = 8
                Case InstallMethod.HYBRID
                    PileConcreteType = 8
            End Select

            ReturnPileConcreteType = PileConcreteType


        End Function


        ''' <summary>
        ''' Returns in index1 and index2 the first and last stress points whose distance from the
        ''' start lies strictly between L1 and l2. Example: distances 0,1,2,3,4 with L1=1 and l2=4
        ''' give 2 and 3; points exactly at 1 or 4 are excluded. When no point is in range, the
        ''' initial values (upper bound, 0) come back, so index1 &gt; index2.
        ''' </summary>
        Public Sub GetNodeIndexes(ByRef index1 As Integer, ByRef index2 As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, L1 As Single, l2 As Single)
            index1 = STRP.Z.GetUpperBound(0)
            index2 = 0
            For i = 0 To STRP.Z.GetUpperBound(0)
                Dim PileLength As Single = StressPointDistanceFromStart(i, STRP)
                If PileLength > L1 And PileLength < l2 Then
                    index1 = System.Math.Min(index1, i)
                    index2 = System.Math.Max(index2, i)
                End If
            Next

        End Sub


        ''' <summary>
        ''' Fills PYpileRES(k).Pcap for stress points k = 0 to X.GetUpperBound(0) - 2. capVal must
        ''' hold one precomputed capacity per SP.Li segment, in the same order.
        ''' </summary>
        Public Sub CalculatePcapOnStressPoints(ByRef STRP As MOD_HelicalPileResults.StressPoint,
                                           capVal As List(Of Double),
                                           ByRef LoadType As Integer,
                                           ByRef C As BuildingCodeTables.CodeSet,
                                           ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef SP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)


            '   Get capacity values
            For index = 1 To STRP.X.GetUpperBound(0) - 1
                'Find SectionType
                For i = 1 To SP.Li.Count
                    ' The first segment whose section id matches the point wins, because of the
                    ' Exit For below. A point with no matching segment keeps its previous Pcap.
                    If SP.Li(i - 1).NonHelicalIndex = STRP.NHsectionID(index - 1) Then
                        ' dL equals (segment Li − distance) / segment dL. It is the point's
                        ' position along the segment, used to size a varying section. Example:
                        ' Li=10, distance 7 and dL=6 give 0.5.
                        Dim dL As Single = (StressPointDistanceFromStart(index - 1, STRP) - SP.Li(i - 1).Li) * -1 / SP.Li(i - 1).dL
                        ' Check for piers that are in rock  or piers that have no change in section (only depth)
                        ' use 1 pier equals 1 rebar for capacity check.

                        If SP.Li(i - 1).IsTampered Then
                            ' SectionType 4 goes to the concrete/timber capacity, with the bearing
                            ' length from getAbearing at dL. A soil type of 5 at this point is
                            ' passed as the confinement flag.
                            If ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).SectionType = 4 Then
                                Dim STR_Length As Double = ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged, dL, SP.Li(i - 1).PreviousSection, True)
                                Dim temp As Boolean = False
                                If STRP.SL(index - 1).SoilType = 5 Then temp = True
                                STRP.PYpileRES(index - 1).Pcap = AxialCapacityWithPileSTRcodeConcTimb(HA, SP, LoadType, C, MyI,
                                                                            ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection,
                                                                            MyXML,
                                                                            temp, STR_Length)

                            ElseIf ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).SectionType = 3 Then
                                Dim temp As Boolean = False
                                If STRP.SL(index - 1).SoilType = 5 Then temp = True

                                Dim Ac_int As Double = ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection.SteelSection_InternalConcreteArea
                                Dim Ac_ext As Double = ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection.SteelSection_ExternalConcreteArea
                                STRP.PYpileRES(index - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(SP, LoadType, C, MyI,
                                                                                ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection.getSteelSection,
                                                                                ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).isInternal, MyXML,
                                                                                Ac_int, Ac_ext, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection.Fc, temp)

                            Else
                                ' Any other section type uses the overload that takes the steel
                                ' section evaluated at dL, with no concrete areas.
                                STRP.PYpileRES(index - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(SP, LoadType, C, MyI,
                                                                                ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getSteelSection(dL, SP.Li(i - 1).PreviousSection, True),
                                                                                ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).isInternal, MyXML)

                            End If

                        Else ' Section has no modifications from P1
                            ' Unmodified segments reuse the per-segment capacity instead of
                            ' recomputing it at every point.
                            STRP.PYpileRES(index - 1).Pcap = capVal.Item(i - 1)
                        End If
                        Exit For
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' True only when every stress point from i1 to i2 has soil type 5. If i1 &gt; i2 the loop
        ''' does not run and the result stays True, which includes the (upper bound, 0) pair
        ''' GetNodeIndexes returns when no point is in range.
        ''' </summary>
        Public Function IsConfinedInRock(ByRef STRP As MOD_HelicalPileResults.StressPoint, i1 As Integer, i2 As Integer) As Boolean
            IsConfinedInRock = True
            For index = i1 To i2
                If STRP.SL(index).SoilType <> 5 Then
                    IsConfinedInRock = False
                    Exit For
                End If
            Next


        End Function
        ''' <summary>
        ''' Utilisation check. Each point's StressCheckP is the larger of |Paxial/Pcap| and
        ''' |PaxialBot/Pcap|; the maximum over all points is returned. Example: Pcap 500, Paxial
        ''' -200 and PaxialBot 250 give 0.4 and 0.5, so 0.5.
        ''' </summary>
        Function PerformSTRcheckMOBILIZED(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PcapCRIT As Double) As Double
            'NONHEL

            PerformSTRcheckMOBILIZED = 0
            PcapCRIT = 0D

            Dim newUG, newLG As Double
            For index = 0 To STRP.PYpileRES.GetUpperBound(0)

                ' A Pcap of zero or less cannot be divided by, so the point gets the sentinel 100,
                ' which normally governs the result.
                If STRP.PYpileRES(index).Pcap > 0 Then
                    newUG = System.Math.Abs(STRP.PYpileRES(index).Paxial / STRP.PYpileRES(index).Pcap)
                    newLG = System.Math.Abs(STRP.PYpileRES(index).PaxialBot / STRP.PYpileRES(index).Pcap)
                    STRP.PYpileRES(index).StressCheckP = System.Math.Max(newUG, newLG)
                Else
                    STRP.PYpileRES(index).StressCheckP = 100D
                End If

                ' This must run before the Max below so it compares against the previous maximum.
                ' A strictly larger ratio moves PcapCRIT, so on ties the earliest point's Pcap
                ' stays.
                If STRP.PYpileRES(index).StressCheckP > PerformSTRcheckMOBILIZED Then PcapCRIT = STRP.PYpileRES(index).Pcap
                PerformSTRcheckMOBILIZED = System.Math.Max(PerformSTRcheckMOBILIZED, STRP.PYpileRES(index).StressCheckP)
            Next

        End Function
        ''' <summary>
        ''' Overwrites per-stress-point soil values with estimates from the SPT record: friction and
        ''' effective cohesion, then clay undrained strength, then elastic modulus, RQD for types
        ''' 4/5 and OCR. The whole block runs only when at least one SPT option is on.
        ''' </summary>
        Public Sub AdjustStressPointsFromSPTrecord(MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySPT As SptAnalysis.BoringRecord, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef EQ_TYPE As Integer, ByRef HP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults)


            '*****************************************************
            'Adjust Soil Parameter Values from SPT
            'Soil_EstimateSu_FromSPT
            '*****************************************************


            If HA.SoilFrictionFromSPT >= enumSPTLayer.DATA_ONLY Or HA.Soil_EstimateE_FromSPT Or HA.Soil_EstimateSu_FromSPT Then
                ' N0 comes from fr; Z, SL, c, N60, Nspt, MyXML and the SVeff arrays used below
                ' must all reach at least this index.
                Dim N0 As Integer = STRP.fr.GetUpperBound(0)
                Dim MyDEPTH As Double
                ' Ymy falls back to MyN1 and becomes the first active index in HP.IsActive. That
                ' stress-point set supplies SVeff and the surface elevation for every point.
                Dim Ymy As Double = MyN1
                For j = 0 To HP.IsActive.GetUpperBound(0)
                    If HP.IsActive(j) Then
                        Ymy = j
                        Exit For
                    End If
                Next

                '   Use Section Beginning Elevation
                MyDEPTH = ModMain.Y_SurfaceGeneral(Ymy, HP.X, DS)

                Dim t_fr(N0) As Double
                Dim NORMAL_EFF As Double
                For i = 0 To N0
                    ' NORMAL_EFF is the surface level minus the point's Z. Example: MyDEPTH 100
                    ' and Z 92 give 8, the value passed as the query depth.
                    NORMAL_EFF = MyDEPTH - STRP.Z(i)
                    ' Friction is recomputed only for a positive EQ_TYPE; the outer guard can
                    ' still be entered for the Su or E options alone.
                    If EQ_TYPE > 0 Then
                        t_fr(i) = MySPT.SetFrictionAtElevation(NORMAL_EFF, STRP.SL(i), HRES.StressPoints(Ymy).SVeff(i), tempUserCode, EQ_TYPE, False, MOD_3D_Project.GeneralInfo, STRP.MyXML(i), STRP.N60(i), STRP.Nspt(i), STRP.N60_NotDepthCorrected(i), HA.Shaft_Friction_Method)
                        STRP.fr(i) = t_fr(i)
                        STRP.SL(i).FrictionAngle = t_fr(i)
                        SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(STRP.SL(i), STRP.N60_NotDepthCorrected(i), DS.ProjectInfo, tempUserCode, STRP.c(i))
                    End If

                    If STRP.SL(i).SoilType = MODsoils.SoilType.CLAY Then 'Soil_EstimateSu_FromSPT
                        If HA.Soil_EstimateSu_FromSPT Then
                            ' Su is estimated only where the friction angle is exactly 0. The
                            ' friction update above runs first in the same pass, so a clay given a
                            ' nonzero angle by SPT keeps its cohesion.
                            If STRP.SL(i).FrictionAngle = 0 Then

                                ' This section can be repeated with Appropriate EQtype
                                STRP.SL(i).Cohesion = MySPT.SetUndrainedStrengthAtElevation(NORMAL_EFF, STRP.SL(i), HRES.StressPoints(Ymy).SVeff(i), tempUserCode, STRP.MyXML(i), MOD_3D_Project.GeneralInfo())
                                STRP.c(i) = STRP.SL(i).Cohesion

                            End If
                        End If
                    End If

                    ' Elastic modulus is estimated for every soil type except 5.
                    If STRP.SL(i).SoilType <> 5 Then
                        If HA.Soil_EstimateE_FromSPT Then
                            STRP.SL(i).ElasticModulus = MySPT.SetElasticityAtElevation(NORMAL_EFF, STRP.SL(i), HRES.StressPoints(Ymy).SVeff(i), tempUserCode)

                        End If
                    End If
                Next

                'If there SL is Bedrock populate RQD if available

                If HA.Soil_EstimateRQD_FromRecord > 0 Then
                    Dim LowLimit As Double = 2.0
                    ' LowLimit is 2.0, or 0.6 when UnitSystem exceeds 1. It is passed to GetLowRQD
                    ' with 2 as its last argument.
                    If DS.ProjectInfo.UnitSystem > 1 Then LowLimit = 0.6
                    For i = 0 To N0
                        If STRP.SL(i).SoilType = 5 Or STRP.SL(i).SoilType = 4 Then 'Bedrock
                            Dim fj As Double = 0
                            NORMAL_EFF = MyDEPTH - STRP.Z(i)
                            Select Case HA.Soil_EstimateRQD_FromRecord
                                Case 1
                                    fj = MySPT.GetLowRQD(NORMAL_EFF, LowLimit, 2)
                                Case 2
                                    fj = MySPT.GetRQDatDepth(NORMAL_EFF)
                            End Select
                            ' A result of zero or less (including a mode other than 1 or 2, which
                            ' leaves fj at 0) keeps the layer's existing RQD.
                            If fj <= 0 Then
                            Else
                                STRP.SL(i).RQD = fj
                            End If

                        End If
                    Next
                End If


                'Estimate OCR from SPT
                If HA.Soil_EstimateOCR_FromSPT Then
                    For i = 0 To N0
                        NORMAL_EFF = MyDEPTH - STRP.Z(i)
                        If STRP.SL(i).SoilType = 0 Or STRP.SL(i).SoilType = 2 Or STRP.SL(i).SoilType = 3 Then
                            ' OCR is set only for soil types 0, 2 and 3. It uses SVeff from both
                            ' the Ymy and the MyN1 stress-point sets.
                            STRP.OCR(i) = MySPT.SetOCRatElevation(NORMAL_EFF, STRP.SL(i), HRES.StressPoints(Ymy).SVeff(i), STRP.N60(i), HRES.StressPoints(MyN1).SVeff(i), MOD_3D_Project.GeneralInfo())
                        End If
                    Next
                End If

            End If

        End Sub

        ' SoilFrictionFromSPT choices (the analysis settings' SPT friction list, by index): 0 takes no
        ' friction from the SPT record; DATA_ONLY = 1 is the first that does (the PileAnalyzer twin
        ' tests the same guard as < 1).
        Private Enum enumSPTLayer As Integer
            DATA_ONLY = 1
        End Enum

    End Class

End Module
