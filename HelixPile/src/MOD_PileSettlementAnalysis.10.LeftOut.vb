' Computes the axial geotechnical capacities of a helical pile at one stress point, indexed by
' MyN. It first fills and adjusts the stress point STRP. Basic properties come first. SPT, DCP and
' CPT records are applied next, then the shear settings. It then builds shaft, cylinder-body and
' plate resistances, each in compression and tension and each as a design and an ultimate value.
' Each result is stored in an HRES array at index MyN. The plate-mode and cylinder-mode totals are
' combined, and the smaller one governs. Every step is also written as a formatted line to MyXL,
' so the order of the calls sets the order of the report.
Imports System.Collections.Generic
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_XmlResults
Imports HelixPile.MOD_InModelTransformation
Imports HelixPile.MOD_SPT
Imports HelixPile.MOD_KR
Imports HelixPile.MOD_Clusters
Imports System.Math
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_DCP
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_ImportCPT
Imports HelixPile.MOD_FormulasIso19902
Imports HelixPile.MOD_Helical
Imports HP

Imports HelixPile.MODsoils


Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Most arguments are passed ByRef and are read or changed in place. FS_Shaft divides the
        ''' ultimate shaft and cylinder-body values, except when tempUserCode.IsActive6 is set, in
        ''' which case resistance factors are used instead. FS_Bearing is used only as the fallback
        ''' value of FS_GEO. IsExaminingTorque lifts the X-to-D restriction, skips the stress-point
        ''' adjustments in Set_Dshaft_AtStressPoints, and zeroes the shear of helicals above the
        ''' grout plate.
        ''' </summary>
        Public Sub SetAllStressPoints(ByRef P3 As CountryLookup.ProjectModel, MyN As Integer, MyB As BoringHelpers.Boring, nF As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, FS_Shaft As Double, FS_Bearing As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, OptionLimitSVEtoTopOfPile As Boolean, Optional IsExaminingTorque As Boolean = False)
            ' PD and PDult collect the design and ultimate compression plate sums. tmpQdirect and
            ' tmpFSDIRECT collect the design and ultimate tension plate sums. As Double locals,
            ' all four start at zero.
            Dim tempDshaft, tmpQpile, tmpQpileArea, MytmpFS, tmpQdirect, tmpFSDIRECT, Pall_min, PULT_min As Double
            Dim PallCYL_min, PallIND_min, PultCYL_min, PultIND_min, PD, PDult, RoundT, tmpFShelix As Double
            Dim hplate, HeliA As Double
            Dim iP, HeliC As Integer
            Dim INCLUDESHAFT_FRICTION As Boolean = True
            ' RestrictXToD reaches both Set_Dshaft_AtStressPoints and the cylinder-mode shaft
            ' call, so turning it off affects both.
            Dim RestrictXToD As Boolean = True

            If IsExaminingTorque Then RestrictXToD = False

            ' Runs first so that the SPT, DCP and CPT adjustments below act on the properties it
            ' sets in STRP.
            SetStressPointBasicProperties(MyN, MyB, nF, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, True, HP, HRES, OptionLimitSVEtoTopOfPile, HP.AnglePlan, P3)


            'ADDRESS ANY SPT RESISTANCES
            Dim SPTflag, DCPflag As Integer
            ' A flag stays at -1 when no record applies, and both flags are later passed to
            ' SetStressPointSHeffect.
            SPTflag = -1
            DCPflag = -1
            If P3.SptRecords IsNot Nothing Then
                If DS.SPTindex >= 0 Then
                    ' SPTflag takes DS.SPTindex as soon as records exist and the index is
                    ' non-negative, before the upper-bound test. DCPflag is set only after both of
                    ' its range tests pass.
                    SPTflag = DS.SPTindex
                    If DS.SPTindex <= P3.SptRecords.Count - 1 Then
                        ' The SPT adjustment takes the friction option from DS.Options. The DCP
                        ' call below takes it from HA.
                        AdjustStressPointsFromSPTrecord(MyN, DS, P3.SptRecords(DS.SPTindex), tempUserCode, STRP, DS.Options.SoilFrictionFromSPT, HA, HP, HRES)
                    End If

                    If DS.SPTindex <= P3.SptRecords.Count - 1 Then
                        ' SPT lateral parameters are adjusted whenever the record index is in
                        ' range. The DCP lateral adjustment further down also requires
                        ' HA.LateralAssume.EstimatePropertiesFromSPTOrCPT.
                        AdjustStressPointsLateralAnalysisParameters(MyN, DS, P3.SptRecords(DS.SPTindex), STRP, HA)
                    End If

                End If
            End If

            If DS.DCP_Index >= 0 Then
                If P3.DCP_Records IsNot Nothing Then
                    If DS.DCP_Index <= P3.DCP_Records.Count - 1 Then
                        DCPflag = DS.DCP_Index
                        AdjustStressPointsFromDCPrecord(MyN, DS, P3.DCP_Records(DS.DCP_Index), tempUserCode, STRP, HA.SoilFrictionFromSPT, HA, HP, HRES)
                        If HA.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                            'DO SPT LATERAL ANALYSIS PARAMETERS FROM DCP HERE
                            AdjustStressPointsLateralAnalysisParametersDCP(MyN, DS, P3.DCP_Records(DS.DCP_Index), STRP, HA)
                        End If
                    End If
                End If
            End If

            'ADDRESS ANY CPT RESISTANCES
            If DS.CPTindex >= 0 Then
                If P3.CptRecords IsNot Nothing Then
                    If DS.CPTindex <= P3.CptRecords.Count - 1 Then
                        ' The CPT adjustment runs after the SPT and DCP ones on the same STRP.
                        ' When several records are linked, it is the last to change the shared
                        ' values.
                        AdjustStressPointsFromCPTlog(MyN, DS, P3.CptRecords(DS.CPTindex), tempUserCode, STRP, DS.Options.SoilFrictionFromSPT, HP, HA, P3)
                    End If
                End If
            End If


            ' Called only after every record-based adjustment, and it receives the flags saying
            ' which SPT and DCP records were used.
            SetStressPointSHeffect(MyN, MyB, MySoils, tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, True, SPTflag, HP, HA, DCPflag)

            Dim SetStressPointADJUSTMENTS As Boolean = True
            If IsExaminingTorque Then SetStressPointADJUSTMENTS = False
            ' Sets the shaft diameters before SetStressPointDesignShear, which reads them through
            ' the same STRP and anchor.
            Set_Dshaft_AtStressPoints(STRP, ModMain.HelicalAnchors(HP.Index), DS, HP, SetStressPointADJUSTMENTS, RestrictXToD)
            SetStressPointDesignShear(MyN, STRP, UseSoilBonds, DS, HA, tempECHO, ModMain.HelicalAnchors(HP.Index), MyXL, HP)

            ' The Texas-cone methods replace the general design shear only when HA.UseTexasDOTcone
            ' is set and the selected SPT record is marked IsTexasCone. A TXdotMethod other than
            ' 0, 1 or 2 leaves the shear as it is. Any exception is swallowed and STRP keeps
            ' whatever it held at that moment. This includes the one raised when SptRecords is
            ' Nothing or DS.SPTindex exceeds its range, since nothing checks the count here.
            If DS.SPTindex >= 0 Then
                Try
                    If HA.UseTexasDOTcone AndAlso P3.SptRecords(DS.SPTindex).IsTexasCone Then
                        Select Case HA.TXdotMethod
                            Case 0
                                SetStressPointDesignShearTexasCone(MyN, STRP, DS, HA, tempECHO, ModMain.HelicalAnchors(HP.Index), MyXL, HP, P3.SptRecords(DS.SPTindex))
                            Case 1
                                SetStressPointDesignShearTexasConeSalman(MyN, STRP, DS, HA, tempECHO, ModMain.HelicalAnchors(HP.Index), MyXL, HP, P3.SptRecords(DS.SPTindex))
                            Case 2
                                SetStressPointDesignShearTexasConeSalman2024(MyN, STRP, DS, HA, tempECHO, ModMain.HelicalAnchors(HP.Index), MyXL, HP, P3.SptRecords(DS.SPTindex))
                        End Select
                    End If
                Catch ex As Exception
                    'DO nothing
                End Try
            End If

            If DS.DCP_Index >= 0 Then
                Try
                    ' Only DCP_Method 1 has a routine. Method 0 and any other value keep the shear
                    ' already set, and exceptions are swallowed as in the SPT block.
                    If HA.DCP_Method > 0 Then
                        Select Case HA.DCP_Method
                            Case 1
                                SetStressPointDesignShearTRM_DIP(MyN, STRP, DS, HA, tempECHO, ModMain.HelicalAnchors(HP.Index), MyXL, HP, P3.DCP_Records(DS.DCP_Index))
                        End Select
                    End If
                Catch ex As Exception
                    'DO nothing
                End Try
            End If

            ' Comes after every design-shear routine, so this zeroing overrides them.
            If IsExaminingTorque Then SetZeroShearStressHelicalsAboveGroutPlate(MyN, STRP, HP)

            ' The non-redundant adjustment is the last change to design shear before any
            ' resistance is summed.
            AdjustDesignShearForNonRedundantPiles(MyN, STRP, HP, tempUserCode, MyXL)

            Dim isPlatedBasedPile As Boolean = True
            ' An upper bound of 0 means a single plate. The flag only controls which report lines
            ' are written; the cylinder values below are still computed.
            If HP.MyPlates.GetUpperBound(0) = 0 Then isPlatedBasedPile = False
            'SHAFT RESISTANCE

            'CALCULATE SHAFT CAPACITIES:  AXIAL STEEL & GEOTECHNICAL SHEAR
            HRES.FXshaftGEO_ULT(MyN) = Return_ShaftGEO(ModMain.HelicalAnchors(HP.Index), DS, STRP, HP)
            ' HeliC starts at the last plate in the array. If that plate is virtual and lies more
            ' than 2.5 times its diameter D, scaled by ConvDX, from the preceding plate in 3D, the
            ' preceding plate is used instead. For example, with D = 0.3 and ConvDX = 1 the limit
            ' is 0.75, so a gap of 1.0 moves HeliC back by one. This test reads
            ' HRES.MyPlates(HeliC - 1), so it relies on a preceding plate.
            HeliC = HP.MyPlates.GetUpperBound(0)
            If HP.MyPlates(HeliC).IsVirtualPlate Then
                If Sqrt((HRES.MyPlates(HeliC).X - HRES.MyPlates(HeliC - 1).X) ^ 2 + (HRES.MyPlates(HeliC).Z - HRES.MyPlates(HeliC - 1).Z) ^ 2 + (HRES.MyPlates(HeliC).Y - HRES.MyPlates(HeliC - 1).Y) ^ 2) > HP.MyPlates(HeliC).D * 2.5 * DS.ProjectInfo.ConvDX Then
                    HeliC = HeliC - 1
                End If
            End If

            iP = 0
            ' hplate, the distance from the stress point to plate HeliC, limits the shaft length
            ' counted in cylinder mode. It is also reused as an argument to the resistance-factor
            ' calls further down.
            hplate = StressPointDistanceToHelicalPlate(iP, HP.MyPlates(HeliC), STRP)
            HRES.FXshaftCylinderGEO_ULT(MyN) = Return_ShaftGEO(ModMain.HelicalAnchors(HP.Index), DS, STRP, HP, hplate, RestrictXToD)

            ' Zeroing here, before the factors are applied, makes every design and tension shaft
            ' value derived below zero as well.
            If HA.IncludeShaftFriction = False Then
                HRES.FXshaftGEO_ULT(MyN) = 0
                HRES.FXshaftCylinderGEO_ULT(MyN) = 0
                MyXL.Add_SimpleText("Analysis does not include shaft friction-adhesion. Resistances set to zero:")
            End If

            MyXL.Add_SimpleEqual("R", "GEO.SHAFT_PL.ULT", Round(HRES.FXshaftGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Shaft resistance for plate mode)")

            If isPlatedBasedPile Then
                MyXL.Add_SimpleEqual("L", "CYL.1", Round(hplate, 3) & MOD_3D_Project.GeneralInfo.UnitL, " length from tip to top plate for shaft resistance in cylinder mode.")
                MyXL.Add_SimpleEqual("R", "GEO.SHAFT_CYL.ULT", Round(HRES.FXshaftCylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Shaft resistance for cylinder mode)")
            End If

            'DESIGN STRENGTH IN COMPRESSION
            HRES.FXcylinderGEO_ULT(MyN) = Return_CylinderGEO(ModMain.HelicalAnchors(HP.Index), DS, STRP, HP)
            If isPlatedBasedPile Then MyXL.Add_SimpleEqual("R", "GEO.CYL.ULT", Round(HRES.FXcylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Cylinder body ultimate geotechnical strength)")
            ' Design equals ultimate divided by FS_Shaft: 120 / 2 gives 60. A zero FS_Shaft gives
            ' infinity through Double division and raises no exception.
            HRES.FXcylinderGEO(MyN) = HRES.FXcylinderGEO_ULT(MyN) / FS_Shaft
            If isPlatedBasedPile Then MyXL.Add_TwoParameterFractionExtended("R", "GEO.CYL.DES", "R", "GEO.CYL.ULT", "", "FS", "SHAFT.GEO", "", Round(HRES.FXcylinderGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Round(HRES.FXcylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), 1, 1, Round(FS_Shaft, 3))

            'DESIGN STRENGTH IN TENSION
            HRES.FXcylinderGEO_Tension(MyN) = HRES.FXcylinderGEO(MyN)

            'DESIGN SHAFT STRENGTH IN BOTH TENSION AND COMPRESSION
            HRES.FXshaftGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) / FS_Shaft
            MyXL.Add_TwoParameterFractionExtended("R", "GEO.SHAFT.DES", "R", "GEO.SHAFT.ULT", "", "FS", "SHAFT.GEO", "", Round(HRES.FXshaftGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Round(HRES.FXshaftGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), 1, 1, Round(FS_Shaft, 3))

            'DESIGN ABOVE VALUES WITHIN CYLINDER STRENGTHS
            HRES.FXshaftCylinderGEO(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN) / FS_Shaft
            If isPlatedBasedPile Then MyXL.Add_TwoParameterFractionExtended("R", "GEO.SHAFT_CYL.DES", "R", "GEO.SHAFT_CYL.ULT", "", "FS", "SHAFT.GEO", "", Round(HRES.FXshaftCylinderGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Round(HRES.FXshaftCylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), 1, 1, Round(FS_Shaft, 3))

            ' The tension shaft values mirror the compression design values unless the IsActive6
            ' block below replaces them.
            HRES.FXshaftTensionGEO(MyN) = HRES.FXshaftGEO(MyN)
            HRES.FXshaftCylinderGEOtension(MyN) = HRES.FXshaftCylinderGEO(MyN)


            'CALCULATE CYLINDER FAILURE MODE BEARING CAPACITIES
            Dim mHpl As Integer = HP.MyPlates.GetUpperBound(0)
            ' Cylinder mode in compression adds the cylinder body, the plate at index 0, the shaft
            ' above it and the tip. For example, 40 + 25 + 30 + 5 gives 100.
            HRES.FXcylinderMethod(MyN) = HRES.FXcylinderGEO(MyN) + HRES.MyPlates(0).CAPGEO(MyN) + HRES.FXshaftCylinderGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN)
            If isPlatedBasedPile Then MyXL.Add_SimpleText("Calculate design cylinder strength mode in compression:")
            If isPlatedBasedPile Then MyXL.Add_FourParameterAdd("R", "GEO.CYLINDER.DES", "R", "GEO.CYL.DES", "", "+", "Q", "PL.1.DES", "", "+", "R", "GEO.SHAFT_CYL.DES", "", "+", "Q", "TIP.DES", "", Round(HRES.FXcylinderGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyPlates(0).CAPGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftCylinderGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyTipPlate.CAPGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXcylinderMethod(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            '-----
            HRES.FXcylinderMethod_ULT(MyN) = HRES.FXcylinderGEO_ULT(MyN) + HRES.MyPlates(0).CAPGEOULT(MyN) + HRES.FXshaftCylinderGEO_ULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            If isPlatedBasedPile Then MyXL.Add_SimpleText("Calculate ultimate cylinder strength mode in compression:")
            If isPlatedBasedPile Then MyXL.Add_FourParameterAdd("R", "GEO.CYLINDER.ULT", "R", "GEO.CYL.ULT", "", "+", "Q", "PL.1.ULT", "", "+", "R", "GEO.SHAFT_CYL.ULT", "", "+", "Q", "TIP.ULT", "", Round(HRES.FXcylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyPlates(0).CAPGEOULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftCylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyTipPlate.CAPGEOULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXcylinderMethod_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            'DESIGN
            HRES.FXcylinderMethod_Tension(MyN) = HRES.FXcylinderGEO(MyN) + HRES.MyPlates(mHpl).CAPGEO_TENS(MyN) + HRES.FXshaftCylinderGEOtension(MyN)
            If isPlatedBasedPile Then MyXL.Add_SimpleText("Calculate design cylinder strength mode in tension:")
            If isPlatedBasedPile Then MyXL.Add_ThreeParameterAdd("R", "GEO.CYLINDER.DES.T", "R", "GEO.CYL.DES", "", "+", "Q", "PL." & CStr(mHpl + 1) & ".DES.T", "", "+", "R", "GEO.SHAFT_CYL.DES", "", Round(HRES.FXcylinderGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyPlates(mHpl).CAPGEO_TENS(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftCylinderGEOtension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), CStr(Round(HRES.FXcylinderMethod_Tension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF))), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            'ULTIMATE
            HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXcylinderGEO_ULT(MyN) + HRES.MyPlates(mHpl).CAPGEOULT_TENS(MyN) + HRES.FXshaftCylinderGEO_ULT(MyN)
            If isPlatedBasedPile Then MyXL.Add_SimpleText("Calculate ultimate cylinder strength mode in tension:")
            If isPlatedBasedPile Then MyXL.Add_ThreeParameterAdd("R", "GEO.CYLINDER.ULT.T", "R", "GEO.CYL.ULT", "", "+", "Q", "PL." & CStr(mHpl + 1) & ".ULT.T", "", "+", "R", "GEO.SHAFT_CYL.ULT", "", Round(HRES.FXcylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyPlates(mHpl).CAPGEOULT_TENS(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftCylinderGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), CStr(Round(HRES.FXcylinderMethod_Tension_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF))), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            MyXL.Add_SimpleText("Calculate individual plate failure mode capacities:")

            'DETERMINE SUM OF PLATE CAPACITIES
            For iP = 0 To HP.MyPlates.GetUpperBound(0)
                PD = PD + HRES.MyPlates(iP).CAPGEO(MyN)
                PDult = PDult + HRES.MyPlates(iP).CAPGEOULT(MyN)
                tmpQdirect = tmpQdirect + HRES.MyPlates(iP).CAPGEO_TENS(MyN)
                tmpFSDIRECT = tmpFSDIRECT + HRES.MyPlates(iP).CAPGEOULT_TENS(MyN)
            Next


            'PLATE BEARING CAPACITIES
            'FXindividualPlate
            'compression
            MyXL.Add_SimpleText("Calculate design capacities for all plates in compression:")
            For iP = 0 To HP.MyPlates.GetUpperBound(0)
                MyXL.Add_SimpleEqual("Design plate capacity Q", "PL." & CStr(iP + 1) & ".DES", Round(HRES.MyPlates(iP).CAPGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Next
            MyXL.Add_SimpleEqual("Sum for all plates: Q", "PLATES.DES", (Round(PD, (MOD_3D_Project.Project3D.GeneralInfo.RoundF))), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            'ADD SHAFT CAPACITY TO PLATES
            HRES.FXindividualPlate(MyN) = PD + HRES.FXshaftGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN)


            MyXL.Add_SimpleText("Design capacity for individual failure mode in compression:")
            MyXL.Add_ThreeParameterAdd("R", "PLATE-MODE.DES", "Q", "PLATES.DES", "", "+", "R", "GEO.SHAFT.DES", "", "+", "Q", "GEO.TIP.DES", "", Round(PD, (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyTipPlate.CAPGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXindividualPlate(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            'Ultimate
            MyXL.Add_SimpleText("Calculate ultimate capacities for all plates in compression:")
            For iP = 0 To HP.MyPlates.GetUpperBound(0)
                MyXL.Add_SimpleEqual("Ultimate plate capacity Q", "PL." & CStr(iP + 1) & ".ULT", Round(HRES.MyPlates(iP).CAPGEOULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Next
            HRES.FXindividualPlate_ULT(MyN) = PDult + HRES.FXshaftGEO_ULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            MyXL.Add_SimpleText("Ultimate capacity for individual failure mode in compression:")
            MyXL.Add_ThreeParameterAdd("R", "PLATE-MODE.ULT", "Q", "PLATES.ULT", "", "+", "R", "GEO.SHAFT.ULT", "", "+", "Q", "GEO.TIP.ULT", "", Round(PDult, (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.MyTipPlate.CAPGEOULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXindividualPlate_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            'Tension
            'Design
            MyXL.Add_SimpleText("Calculate capacities for individual plate mode in tension:")
            MyXL.Add_SimpleText("Calculate design capacity:")
            For iP = 0 To HP.MyPlates.GetUpperBound(0)
                MyXL.Add_SimpleEqual("Design tension plate capacity Q", "PL." & CStr(iP + 1) & ".DES.T", Round(HRES.MyPlates(iP).CAPGEO_TENS(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Next
            ' Plate mode in tension has no tip term.
            HRES.FXindividualPlateTension(MyN) = tmpQdirect + HRES.FXshaftTensionGEO(MyN)
            MyXL.Add_TwoParameterAdd("R", "PLATE-MODE.DES.TENSION", "Q", "PLATES.DES.TENSION", "R", "GEO.SHAFT.DES.TENSION", Round(HRES.FXindividualPlateTension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Round(tmpQdirect, (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftTensionGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)))
            'Ultimate
            MyXL.Add_SimpleText("Calculate ultimate capacity:")
            For iP = 0 To HP.MyPlates.GetUpperBound(0)
                MyXL.Add_SimpleEqual("Ultimate tension plate capacity Q", "PL." & CStr(iP + 1) & ".ULT.T", Round(HRES.MyPlates(iP).CAPGEOULT_TENS(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Next
            HRES.FXindividualPlateTension_ULT(MyN) = tmpFSDIRECT + HRES.FXshaftGEO_ULT(MyN)
            MyXL.Add_TwoParameterAdd("R", "PLATE-MODE.ULT.TENSION", "Q", "PLATES.ULT.TENSION", "R", "GEO.SHAFT.ULT.TENSION", Round(HRES.FXindividualPlateTension_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Round(tmpFSDIRECT, (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), Round(HRES.FXshaftGEO_ULT(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)))
            'END CALCULATE INDIVIDUAL PLATE FAILURE MODE BEARING CAPACITY
            If HP.MyPlates.GetUpperBound(0) = 0 Then
                MyXL.Add_SimpleText("Cylinder failure mode not calculated since pile has only one plate.")
                HRES.FXcylinderMethod(MyN) = HRES.FXindividualPlate(MyN) + 0.001
                HRES.FXcylinderMethod_ULT(MyN) = HRES.FXindividualPlate_ULT(MyN) + 0.001
                HRES.FXcylinderMethod_Tension(MyN) = HRES.FXindividualPlateTension(MyN) + 0.001
                HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXindividualPlateTension_ULT(MyN) + 0.001
                HRES.FXshaftCylinderGEO(MyN) = HRES.FXshaftCylinderGEO(MyN)
                HRES.FXshaftCylinderGEO_ULT(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN)
            End If
            'PHI FACTORS
            Dim tPhiCYL1 As Double = 1
            Dim tPhiCYL1_Tension As Double = 1
            Dim tPhiSteel2 As Double
            Dim tPhiSteel2_Tension As Double
            Dim tPhiSteel3 As Double
            Dim tPhiSteel3_Tension As Double
            Dim PFMFAil As Integer

            ' When IsActive6 is set, design values become ultimate values times a factor taken
            ' from Reinforcements(1), instead of ultimate divided by FS_Shaft. For example, 120 ×
            ' 0.6 gives 72 where 120 / 2 gave 60. The plate and tip capacities read from HRES are
            ' not rescaled here.
            If tempUserCode.IsActive6 Then
                PFMFAil = 1
                mHpl = HP.MyPlates.GetUpperBound(0)
                ReturnEquivalentPhi_AASHTOtype(tPhiCYL1, tPhiCYL1_Tension, STRP, tempUserCode.Reinforcements(PFMFAil), PFMFAil, 0)
                ReturnEquivalentPhi_AASHTOtype(tPhiSteel2, tPhiSteel2_Tension, STRP, tempUserCode.Reinforcements(PFMFAil), PFMFAil, 0, hplate)
                ReturnEquivalentPhi_AASHTOtype(tPhiSteel3, tPhiSteel3_Tension, STRP, tempUserCode.Reinforcements(PFMFAil), PFMFAil, 0, hplate)

                ' The cylinder-mode shaft takes the factor computed with hplate. The plate-mode
                ' shaft, further down, takes the cylinder-body factor.
                HRES.FXshaftCylinderGEO(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN) * tPhiSteel3
                HRES.FXshaftCylinderGEOtension(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN) * tPhiSteel3_Tension
                HRES.FXcylinderGEO(MyN) = HRES.FXcylinderGEO_ULT(MyN) * tPhiCYL1
                HRES.FXcylinderGEO_Tension(MyN) = HRES.FXcylinderGEO_ULT(MyN) * tPhiCYL1_Tension
                HRES.FXcylinderMethod(MyN) = HRES.FXcylinderGEO(MyN) + HRES.FXshaftCylinderGEO(MyN) + HRES.MyPlates(0).CAPGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN)
                HRES.FXcylinderMethod_Tension(MyN) = HRES.FXcylinderGEO_Tension(MyN) + HRES.FXshaftCylinderGEOtension(MyN) + HRES.MyPlates(mHpl).CAPGEO_TENS(MyN)
                HRES.FXshaftGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) * tPhiCYL1
                HRES.FXshaftTensionGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) * tPhiCYL1_Tension
                ' Plate mode is rebuilt from PD and tmpQdirect because its shaft term has just
                ' changed. Those sums were taken before any factors were applied.
                HRES.FXindividualPlate(MyN) = PD + HRES.FXshaftGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN)
                HRES.FXindividualPlateTension(MyN) = tmpQdirect + HRES.FXshaftTensionGEO(MyN)
            End If

            'CAPACITIES
            HRES.PallGEO(MyN) = Min(HRES.FXindividualPlate(MyN), HRES.FXcylinderMethod(MyN))
            HRES.PallGEOtension(MyN) = Min(HRES.FXindividualPlateTension(MyN), HRES.FXcylinderMethod_Tension(MyN))
            HRES.PultGEO(MyN) = Min(HRES.FXindividualPlate_ULT(MyN), HRES.FXcylinderMethod_ULT(MyN))
            HRES.PultGEOtension(MyN) = Min(HRES.FXindividualPlateTension_ULT(MyN), HRES.FXcylinderMethod_Tension_ULT(MyN))

            If isPlatedBasedPile Then
                MyXL.Add_SimpleText("The critical design geotechnical capacity in compression is determined from:")
                MyXL.Add_TwoParameterMinComma("R", "GEO.DES.COMP", "R", "PLATE-MODE.DES", "R", "GEO.CYLINDER.DES", Round(HRES.PallGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The critical ultimate geotechnical capacity in compression is determined from:")
                MyXL.Add_TwoParameterMinComma("R", "GEO.ULT.COMP", "R", "PLATE-MODE.ULT", "R", "GEO.CYLINDER.ULT", Round(HRES.PultGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                MyXL.Add_SimpleText("The critical design geotechnical capacity in tension is determined from:")
                MyXL.Add_TwoParameterMinComma("R", "GEO.DES.TENSION", "R", "PLATE-MODE.DES.T", "R", "GEO.CYLINDER.DES.T", Round(HRES.PallGEOtension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The critical ultimate geotechnical capacity in tension is determined from:")
                MyXL.Add_TwoParameterMinComma("R", "GEO.ULT.TENSION", "R", "PLATE-MODE.ULT.TENSION", "R", "GEO.CYLINDER.ULT.T", Round(HRES.PultGEOtension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Else
                MyXL.Add_SimpleText("Pile has one plate, individual plate mode controls capacity:")
                MyXL.Add_SimpleText("The critical design geotechnical capacity in compression is:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.COMP", Round(HRES.PallGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The ultimate design geotechnical capacity in compression is:")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.COMP", Round(HRES.PultGEO(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                MyXL.Add_SimpleText("The critical design geotechnical capacity in tension is:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.TENSION", Round(HRES.PallGEOtension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The ultimate design geotechnical capacity in tension is:")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.TENSION", Round(HRES.PultGEOtension(MyN), (MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            End If


            'FOR RARE SITUATIONS WHERE OPTION IS PUT IN ANALYSIS PARAMETERS TO IGNORE CYLINDER STRENGTH
            If HA.IgnoreCylinderFailure Then
                MyXL.Add_SimpleText("User has selected option to ignore cylinder strength")
                HRES.PallGEO(MyN) = HRES.FXindividualPlate(MyN)
                HRES.PallGEOtension(MyN) = HRES.FXindividualPlateTension(MyN)
                HRES.PultGEO(MyN) = HRES.FXindividualPlate_ULT(MyN)
                HRES.PultGEOtension(MyN) = HRES.FXindividualPlateTension_ULT(MyN)
                MyXL.Add_SimpleText("Cylinder strengths set artificially to be slightly greater than plate mode +0.01")
                HRES.FXcylinderMethod_ULT(MyN) = HRES.FXindividualPlate_ULT(MyN) + 0.01
                HRES.FXcylinderMethod(MyN) = HRES.FXindividualPlate(MyN) + 0.01
                HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXindividualPlateTension_ULT(MyN) + 0.01
                HRES.FXcylinderMethod_Tension(MyN) = HRES.FXindividualPlateTension(MyN) + 0.01
            End If

            'CALCULATE GEOTECH (KT) FS
            If (HRES.PallGEO(MyN) > 0) Then
                HRES.FS_GEO(MyN) = HRES.PultGEO(MyN) / HRES.PallGEO(MyN)
            Else
                HRES.FS_GEO(MyN) = FS_Bearing
            End If
            ' Runs after every capacity for MyN has been written to HRES.
            SetCylinderStrenghtToZero(HRES.StressPoints(MyN), HP)

        End Sub


    End Class


End Module
