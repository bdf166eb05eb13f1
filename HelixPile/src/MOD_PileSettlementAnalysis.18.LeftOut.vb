' Works out the design axial compression capacity of a pile for analysis stage MyN. It returns it
' as QDES, both as the return value and through the ByRef argument. Under the torque rating
' method, a helical pile's capacity is kT times the torque rating, capped by the summed plate
' structural capacities and divided by GammaBearing. Otherwise the tip is located from the pile
' head, inclination, plan angle and length, and tip bearing is optionally added. For helical
' piles, each plate (plus an optional external RC element) is then placed along the axis, and its
' area is reduced for grout. Its compression and tension resistances come from
' CalculatePlateCapGEO_ULT, then are adjusted for disturbance, cone uplift and structural limits,
' and divided by the bearing factor. Each step is written to the plate's MyXML(MyN) report.
' SP.MyPlates and HRES.MyPlates must already hold an entry for every plate position used.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        Public Function SetPlate_Strengths(MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef H As Helical_Anchor, ByRef TB As Calculations.Tieback, ByRef SP As Helical_Pile,
                                           ByRef MyB As BoringHelpers.Boring, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                           ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef GammaBearing As Double, ByRef GammaShaft As Double, ByRef QDES As Double, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, ByRef P3 As CountryLookup.ProjectModel, OptUseExternalRC As Boolean) As Double

            Dim i As Integer
            Dim temparea1 As Double
            Dim ApproximateObliquity As Double
            Dim ApproxObliquity As Double
            Dim GammaGeneral As Double
            Dim CheckPlate As Integer
            Dim MyTempSoil As New EarthPressure.SoilLayer2
            Dim TipTensionULT As Double
            Dim msg As String
            ' Starts as the bearing factor; it is replaced later when the code set's sixth option
            ' is active.
            GammaGeneral = GammaBearing
            Dim xLead As Double
            Dim yLead As Double
            Dim zLead As Double
            ' First plate spacing; with identical plates this value is reused for every plate.
            Dim Splate As Double = H.MyPlates(0).S
            ' Copies the analysis flag onto SP, so the capacity routines that receive SP see the
            ' same shaft friction setting.
            SP.IncludeShaftFriction = HA.IncludeShaftFriction

            ' QDES is ByRef, so resetting it here means the caller never keeps a previous stage's
            ' total; tip and plate design values are added to it below.
            QDES = 0
            Dim QTOP As Double = 0
            Dim QDES_PLATE As Double
            Dim TenDES_PLATE As Double
            Dim TenDisturbed_PLATE As Double
            Dim j As Integer
            Dim dblPlateEffectiveArea As Double
            Dim dblInstallationReductionFactor As Double
            Dim dblInstallationReductionFactorTENS As Double
            Dim dblCorrosionFactor As Double
            Dim IsComp_SecondaryPlateLine As Boolean
            Dim ConsiderDisturbance As Boolean = False 'used to determine if the installation disturbance for sand/clay will be applied, set false by default
            Dim dblUplift_CONE_RESISTANCE As Double 'temporary variable to store the uplift cone wedge weight resistance
            ' The torque path runs only for helical piles; a non-helical pile with this option set
            ' still goes through the bearing path.
            If HA.UseTorqueRatingMethod = True And SP.IsHelical Then
                msg = " Torque rating method"
                ' Torque correlation: for example kT 10 and TorqueRating 20 give QTOP 200.
                QTOP = H.kT * H.TorqueRating

                Dim TempSum As Double = 0
                ' With identical plates, one plate's structural capacity times the count is used,
                ' e.g. Qs 50 with Nhelix 3 gives 150.
                If Not H.UseDifferentPlates Then
                    TempSum = H.MyPlates(0).Qs * H.Nhelix
                Else
                    For i = 0 To H.MyPlates.Count - 1
                        TempSum += H.MyPlates(i).Qs
                    Next
                End If
                ' Capacity is the smaller of torque and structural sum: min(200, 150) = 150; with
                ' GammaBearing 2, QDES becomes 75. No plate positions or per-plate results are
                ' written on this path.
                QTOP = Math.Min(QTOP, TempSum)
                QDES = QTOP / GammaBearing
            Else
                ' Degrees to radians. Angle acts as inclination from horizontal (its cosine scales
                ' the plan offsets), and AnglePlan as the direction in plan.
                ApproximateObliquity = (SP.Angle * Math.PI) / 180
                ApproxObliquity = (SP.AnglePlan * Math.PI) / 180
                ' The tip lies Lfix+Lfree back along the axis from the head. For Angle 90 and
                ' length 10, xLead = X, zLead = Y and yLead = SP.Z - 10, so SP.Z is the vertical
                ' coordinate.
                xLead = SP.X - (SP.Lfix + SP.Lfree) * Math.Cos(ApproximateObliquity) * Math.Cos(ApproxObliquity)
                yLead = SP.Z - (SP.Lfix + SP.Lfree) * Math.Sin(ApproximateObliquity)
                zLead = SP.Y - (SP.Lfix + SP.Lfree) * Math.Cos(ApproximateObliquity) * Math.Sin(ApproxObliquity)
                ' The vertical value held in yLead goes back into Z and zLead into Y, keeping the
                ' SP axis convention.
                HRES.MyTipPlate.X = xLead
                HRES.MyTipPlate.Z = yLead
                HRES.MyTipPlate.Y = zLead

                If SP.IsHelical Then
                    ' Helical tip area is a circle of diameter H.Dp, converted with ConvDX and
                    ' squared, since it is an area.
                    HRES.MyTipPlate.Ah = Math.PI / 4 * (H.Dp * MOD_3D_Project.GeneralInfo.ConvDX) ^ 2
                    HRES.MyTipPlate.D = H.Dp
                Else
                    If HP.UseBelledCaisson Then
                        ' A belled tip takes the larger of the bell circle and the last shaft
                        ' segment's bearing area; the diameter likewise takes the larger of the
                        ' two.
                        HRES.MyTipPlate.Ah = Math.Max(Math.PI * HP.BelledDiam ^ 2 / 4, CDbl(ModMain.NonHelicalSections(SP.Li(SP.Li.Count - 1).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)))
                        HRES.MyTipPlate.D = Math.Max(HP.BelledDiam, CDbl(ModMain.NonHelicalSections(SP.Li(SP.Li.Count - 1).NonHelicalIndex).getDside))
                    Else
                        ' The bearing area and side dimension come from the section of the last
                        ' shaft segment.
                        HRES.MyTipPlate.Ah = ModMain.NonHelicalSections(SP.Li(SP.Li.Count - 1).NonHelicalIndex).getAbearing(HP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
                        HRES.MyTipPlate.D = ModMain.NonHelicalSections(SP.Li(SP.Li.Count - 1).NonHelicalIndex).getDside
                    End If
                End If


                ' The tip is handled as a flat plate, so it has no pitch.
                HRES.MyTipPlate.Pitch = 0


                If HA.IncludeTipResistance = True Then
                    ' Tip ultimate capacity uses the same routine as the helical plates, labelled
                    ' "TIP", with disturbance off and mode 0; its tension output goes into
                    ' TipTensionULT.
                    HRES.MyTipPlate.CAPGEOULT(MyN) = CalculatePlateCapGEO_ULT(HRES.MyTipPlate, MyN, ST, GWT, MyB, MySoils, tempUserCode,
                                                                              DS1, UseCustomLineMode, SP, TipTensionULT,
                                                                              HRES.MyTipPlate.MyXML(MyN), "TIP", HA, HP, False, 0, P3)

                    If tempUserCode.IsActive6 Then
                        ' The bearing factor becomes the reciprocal of the code set's tip
                        ' resistance value, e.g. a returned 0.5 gives GammaGeneral 2.
                        GammaGeneral = 1 / tempUserCode.Reinforcements(1).Return_TipResist(MyTempSoil.SoilType, 1)
                        HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("AASHTO Safety factor on bearing " & GREEK_GAMMA, "bearing", Math.Round(GammaGeneral, 3), " soil " & MyTempSoil.Name)
                    End If
                    ' Design = ultimate / factor, e.g. 300 / 2 = 150.
                    HRES.MyTipPlate.CAPGEO(MyN) = HRES.MyTipPlate.CAPGEOULT(MyN) / GammaGeneral
                    HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterFractionExtended("Qtip", "Comp.DES", "Q", "Comp.ULT", "", GREEK_GAMMA, "Bearing", "", Math.Round(HRES.MyTipPlate.CAPGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.GeneralInfo.UnitF, Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 0, 0, Math.Round(GammaGeneral, 3))

                    ' Tip design capacity is added first, before any plates.
                    QDES = QDES + HRES.MyTipPlate.CAPGEO(MyN)
                Else
                    ' Both values are zeroed, so results from an earlier run of this stage do not
                    ' remain when tip resistance is off.
                    HRES.MyTipPlate.CAPGEO(MyN) = 0
                    HRES.MyTipPlate.CAPGEOULT(MyN) = 0
                End If

                ' Creates the tip object on first use, so the copies below never hit an empty
                ' reference.
                If SP.MyTipPlate Is Nothing Then SP.MyTipPlate = New HelicPlatePositioned

                ' Mirrors the tip geometry onto SP as well as HRES.
                SP.MyTipPlate.D = HRES.MyTipPlate.D
                SP.MyTipPlate.Ah = HRES.MyTipPlate.Ah
                SP.MyTipPlate.X = HRES.MyTipPlate.X
                SP.MyTipPlate.Z = HRES.MyTipPlate.Z
                SP.MyTipPlate.Y = HRES.MyTipPlate.Y

                ' Non-helical piles end here, with only the tip contribution in QDES.
                If SP.IsHelical Then
                    msg = "Bearing plate method"
                    If HA.UseLimitingEffectiveStress Then msg = msg & ", with limiting stress"
                    Dim XTemphelic As Double
                    Dim YTemphelic As Double
                    Dim ZTemphelic As Double
                    ' The first plate sits InitialOffset up the axis from the tip; for a vertical
                    ' pile only the vertical coordinate changes, by InitialOffset.
                    XTemphelic = xLead + H.InitialOffset * Math.Cos(ApproximateObliquity) * Math.Cos(ApproxObliquity)
                    YTemphelic = yLead + H.InitialOffset * Math.Sin(ApproximateObliquity)
                    ZTemphelic = zLead + H.InitialOffset * Math.Cos(ApproximateObliquity) * Math.Sin(ApproxObliquity)
                    j = 0
                    Dim IsExternalPlate As Boolean = False
                    Dim HexternalIsCounted As Integer = 0
                    ' An external RC element is counted as one extra plate position after the
                    ' helical plates, at index Nhelix.
                    If OptUseExternalRC And H.HasExternalRC Then HexternalIsCounted = 1
                    ' CheckPlate is 1-based; CheckPlateAcutual is the 0-based index into
                    ' SP.MyPlates and HRES.MyPlates.
                    For CheckPlate = 1 To H.Nhelix + HexternalIsCounted
                        Dim CheckPlateAcutual As Integer = CheckPlate - 1
                        ' Per-plate flags are reset, so values from the previous plate never carry
                        ' over.
                        dblInstallationReductionFactor = 0
                        IsComp_SecondaryPlateLine = False
                        IsExternalPlate = False
                        ' Plate 1 keeps the position set above and j = 0.
                        If CheckPlate > 1 Then
                            If CheckPlate <= H.Nhelix Then
                                If H.UseDifferentPlates Then
                                    ' Differing plates: each plate's own S is added to the running
                                    ' position, so S is the distance from the previous plate, and
                                    ' j selects that plate's properties.
                                    j = CheckPlate - 1
                                    Splate = H.MyPlates(j).S
                                    XTemphelic += (Splate * Math.Cos(ApproximateObliquity) * Math.Cos(ApproxObliquity))
                                    YTemphelic += Splate * Math.Sin(ApproximateObliquity)
                                    ZTemphelic += (Splate * Math.Cos(ApproximateObliquity) * Math.Sin(ApproxObliquity))
                                Else
                                    Splate = H.MyPlates(0).S
                                    ' Identical plates: position = offset + S·(k-1). For example,
                                    ' offset 0.3 and S 0.9 put plate 3 at 2.1 along the axis. j
                                    ' stays 0, so plate 0's properties serve every plate.
                                    XTemphelic = xLead + ((Splate * (CheckPlate - 1)) + H.InitialOffset) * Math.Cos(ApproximateObliquity) * Math.Cos(ApproxObliquity)
                                    YTemphelic = yLead + ((Splate * (CheckPlate - 1)) + H.InitialOffset) * Math.Sin(ApproximateObliquity)
                                    ZTemphelic = zLead + ((Splate * (CheckPlate - 1)) + H.InitialOffset) * Math.Cos(ApproximateObliquity) * Math.Sin(ApproxObliquity)
                                End If
                            Else
                                ' The external element sits Lexternal down the axis from the pile
                                ' head, not from the tip; j keeps its last value.
                                IsExternalPlate = True
                                XTemphelic = SP.X - SP.Lexternal * Math.Cos(ApproximateObliquity) * Math.Cos(ApproxObliquity)
                                YTemphelic = SP.Z - SP.Lexternal * Math.Sin(ApproximateObliquity)
                                ZTemphelic = SP.Y - SP.Lexternal * Math.Cos(ApproximateObliquity) * Math.Sin(ApproxObliquity)
                                ' The external element is flagged as a separate bearing line when
                                ' the stored coordinates of this entry and the previous one are at
                                ' least 2.5 plate diameters apart, e.g. D 0.5 with ConvDX 1 gives
                                ' a threshold of 1.25.
                                If H.Nhelix + HexternalIsCounted > 1 AndAlso Math.Sqrt((SP.MyPlates(CheckPlateAcutual).X - SP.MyPlates(CheckPlateAcutual - 1).X) ^ 2 +
                                     (SP.MyPlates(CheckPlateAcutual).Y - SP.MyPlates(CheckPlateAcutual - 1).Y) ^ 2 +
                                     (SP.MyPlates(CheckPlateAcutual).Z - SP.MyPlates(CheckPlateAcutual - 1).Z) ^ 2) >= 2.5 * SP.MyPlates(CheckPlateAcutual).D * MOD_3D_Project.Project3D.GeneralInfo.ConvDX Then
                                    IsComp_SecondaryPlateLine = True
                                End If
                            End If
                        End If

                        ' Y/Z are swapped as for the tip; these coordinates feed the capacity
                        ' routines and bearing graphs.
                        SP.MyPlates(CheckPlateAcutual).X = XTemphelic
                        SP.MyPlates(CheckPlateAcutual).Z = YTemphelic
                        SP.MyPlates(CheckPlateAcutual).Y = ZTemphelic

                        HRES.MyPlates(CheckPlateAcutual).X = XTemphelic
                        HRES.MyPlates(CheckPlateAcutual).Z = YTemphelic
                        HRES.MyPlates(CheckPlateAcutual).Y = ZTemphelic

                        If IsExternalPlate = True Then
                            ' The external element's area is its RC section area in converted
                            ' units.
                            temparea1 = H.RC.Area * (MOD_3D_Project.Project3D.GeneralInfo.ConvDX ^ 2)
                        Else
                            temparea1 = H.MyPlates(j).AhelixEffective
                        End If

                        ' Grout area loss is evaluated twice: with offset 0 for compression, and
                        ' with offset -Dh·ConvDX/0.5 for tension, e.g. Dh 0.3 gives -0.6.
                        dblInstallationReductionFactor = SP.AreaLossDueToShaftGrout(H, HRES.MyPlates(CheckPlateAcutual), 0) 'FIRST APPLY FOR COMPRESSION
                        dblInstallationReductionFactorTENS = SP.AreaLossDueToShaftGrout(H, HRES.MyPlates(CheckPlateAcutual), -H.MyPlates(j).Dh * MOD_3D_Project.GeneralInfo.ConvDX / 0.5) 'and THEN FOR TENSION

                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("A", "PL1." & CStr(CheckPlateAcutual + 1), Math.Round(temparea1, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & "2, defined plate area.")
                        ' Only a positive compression loss reduces the plate area, and that
                        ' reduced area is used for both directions.
                        If dblInstallationReductionFactor > 0 Then
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("A", "L.Grout", Math.Round(dblInstallationReductionFactor, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & "2, area lost due to grout column.")
                            temparea1 -= dblInstallationReductionFactor
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterSubtract("A", "PL1." & CStr(CheckPlateAcutual + 1), "A", "PL1." & CStr(CheckPlateAcutual + 1), "A", "L.Grout", Math.Round(temparea1, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & "2, effective plate area.")
                        End If

                        'for tension
                        dblPlateEffectiveArea = temparea1 'means no change for tension
                        ' The tension loss is applied only when there is no compression loss, and
                        ' is clamped at zero, e.g. 1.0 - 0.2 gives a tension area of 0.8.
                        If dblInstallationReductionFactorTENS > 0 And dblInstallationReductionFactor = 0 Then
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("A", "L.Grout", Math.Round(dblInstallationReductionFactorTENS, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & "2, area lost due to grout column.")
                            dblPlateEffectiveArea = Math.Max(temparea1 - dblInstallationReductionFactorTENS, 0) 'only for tension
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterSubtract("A", "PL1." & CStr(CheckPlateAcutual + 1), "A.T", "PL1." & CStr(CheckPlateAcutual + 1), "A", "L.Grout", Math.Round(dblPlateEffectiveArea, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & "2, effective plate area for tension.")
                        End If

                        'Helical plates, both compression and tension:
                        If IsExternalPlate Then
                            ' The external element is given a nominal thickness, its RC height as
                            ' diameter, and no pitch.
                            SP.MyPlates(CheckPlateAcutual).T = 0.01
                            SP.MyPlates(CheckPlateAcutual).D = H.RC.Height
                            SP.MyPlates(CheckPlateAcutual).Pitch = 0
                        Else
                            SP.MyPlates(CheckPlateAcutual).T = H.MyPlates(j).Th
                            SP.MyPlates(CheckPlateAcutual).D = H.MyPlates(j).Dh
                            SP.MyPlates(CheckPlateAcutual).Pitch = H.MyPlates(j).Pitch
                        End If
                        ' The stored area is the compression-effective area; tension differences
                        ' are applied later as a ratio.
                        SP.MyPlates(CheckPlateAcutual).Ah = temparea1

                        HRES.MyPlates(CheckPlateAcutual).X = SP.MyPlates(CheckPlateAcutual).X
                        HRES.MyPlates(CheckPlateAcutual).Y = SP.MyPlates(CheckPlateAcutual).Y 'These must be defined in SP (helical pile) as well, only needed for the bearing graphs
                        HRES.MyPlates(CheckPlateAcutual).Z = SP.MyPlates(CheckPlateAcutual).Z
                        HRES.MyPlates(CheckPlateAcutual).Ah = SP.MyPlates(CheckPlateAcutual).Ah
                        ' A plate flagged as a separate line is kept out of the cylinder
                        ' calculation.
                        HRES.MyPlates(CheckPlateAcutual).DoNotConsiderInCylinder = IsComp_SecondaryPlateLine
                        HRES.MyPlates(CheckPlateAcutual).D = SP.MyPlates(CheckPlateAcutual).D
                        HRES.MyPlates(CheckPlateAcutual).T = SP.MyPlates(CheckPlateAcutual).T
                        HRES.MyPlates(CheckPlateAcutual).Pitch = SP.MyPlates(CheckPlateAcutual).Pitch
                        ' Once a clays disturbance method index of 0 or more is seen, the flag
                        ' stays true for the rest of the loop.
                        If HA.DistrubanceMethodHelical_Clays >= 0 Then
                            ConsiderDisturbance = True
                        End If

                        'disturbance is not considered for the leading plate here
                        Dim ConsiderDisturbanceULT As Boolean = ConsiderDisturbance
                        ' The ultimate call runs without disturbance for the leading plate; its
                        ' tension disturbance is handled separately below.
                        If CheckPlate = 1 Then ConsiderDisturbanceULT = False
                        'tension and compression resistances
                        QDES_PLATE = CalculatePlateCapGEO_ULT(HRES.MyPlates(CheckPlateAcutual), MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1,
                                                              UseCustomLineMode, SP, TenDES_PLATE, HRES.MyPlates(CheckPlateAcutual).MyXML(MyN),
                                                              "PL" & CStr(CheckPlateAcutual + 1), HA, HP, ConsiderDisturbanceULT, 0, P3)

                        ' By default the disturbed tension equals the undisturbed value.
                        TenDisturbed_PLATE = TenDES_PLATE
                        If ConsiderDisturbance = True And CheckPlate = 1 Then
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleText("Su disturbance effects considered only for tension on leading helical plate.")
                            ' Leading plate only: a second call with disturbance on and mode -1
                            ' returns the disturbed tension value, logged to the same report.
                            TenDisturbed_PLATE = CalculatePlateCapGEO_ULT(HRES.MyPlates(CheckPlateAcutual), MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1,
                                                                          UseCustomLineMode, SP, TenDES_PLATE, HRES.MyPlates(CheckPlateAcutual).MyXML(MyN),
                                                                          "PL" & CStr(CheckPlateAcutual + 1), HA, HP, True, -1, P3)
                        End If
                        ' Tension resistances are scaled by tension area over compression area,
                        ' e.g. 0.8/1.0 turns 100 into 80.
                        If temparea1 > 0 And dblPlateEffectiveArea < temparea1 Then
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("Adjust tension capacity x m", "area.tension", Math.Round(dblPlateEffectiveArea / temparea1, 3), " due to differences in tension and compression areas from external grout")

                            'add this condition for tension resistance
                            TenDisturbed_PLATE *= dblPlateEffectiveArea / temparea1
                            TenDES_PLATE *= dblPlateEffectiveArea / temparea1
                        End If

                        If IsExternalPlate = True Then
                            ' The external element gets a tiny nonzero tension value rather than
                            ' zero, so it adds essentially no tension resistance.
                            TenDES_PLATE = 0.0000001
                            TenDisturbed_PLATE = TenDES_PLATE
                        End If

                        ' Installation disturbance multipliers are looked up by plate index and
                        ' also scale the ultimate values stored on HRES.
                        If HA.ConsiderDisturbanceEffects = True AndAlso CodeTables.PileHandler IsNot Nothing Then

                            Dim ccsTemp As Double = 1 'compression
                            Dim ccsTempTENS As Double = 1 'tension
                            ccsTemp = CodeTables.PileHandler.Return_Installation_Distrurbance(CheckPlateAcutual)
                            ccsTempTENS = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(CheckPlateAcutual)

                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleText("Installation disturbance effects considered:")
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("M", "D.Comp", Math.Round(ccsTemp, 3), " disturbance factor for compression")
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("M", "D.Tension", Math.Round(ccsTempTENS, 3), " disturbance factor for tension")

                            Dim CAPcompB4 As Double = HRES.MyPlates(CheckPlateAcutual).CAPGEOULT(MyN)
                            Dim CAPendsB4 As Double = HRES.MyPlates(CheckPlateAcutual).CAPGEOULT_TENS(MyN)
                            HRES.MyPlates(CheckPlateAcutual).CAPGEOULT(MyN) *= ccsTemp
                            HRES.MyPlates(CheckPlateAcutual).CAPGEOULT_TENS(MyN) *= ccsTempTENS
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMultiply("Q", "PL." & CStr(CheckPlateAcutual + 1) & ".ULT.Comp", Math.Round(CAPcompB4, MOD_3D_Project.Project3D.GeneralInfo.RoundF), "", "M", "D.Comp", Math.Round(HRES.MyPlates(CheckPlateAcutual).CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMultiply("Q", "PL." & CStr(CheckPlateAcutual + 1) & "ULT.Tension", Math.Round(CAPendsB4, MOD_3D_Project.Project3D.GeneralInfo.RoundF), "", "M", "D.Tension", Math.Round(HRES.MyPlates(CheckPlateAcutual).CAPGEOULT_TENS(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                            ' For example ccsTemp 0.9 turns 200 into 180; tension starts again
                            ' from the disturbed value before its factor is applied.
                            QDES_PLATE *= ccsTemp
                            TenDES_PLATE = TenDisturbed_PLATE * ccsTempTENS
                        End If
                        'for both compression and tension, depending on direction, use either the tension or compression structural capacity
                        HRES.MyPlates(CheckPlateAcutual).CAPSTR(MyN) = H.MyPlates(j).Qs
                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("Qstr", "ULT.PL" & CStr(CheckPlateAcutual + 1), Math.Round(HRES.MyPlates(CheckPlateAcutual).CAPSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " structural plate capacity")
                        ' A corrosion factor other than 1 scales the reported structural capacity
                        ' CAPSTR.
                        dblCorrosionFactor = AdjustPlateSTR_ForCorrosionLoss(MyN, HRES, H.MyPlates(j))
                        If dblCorrosionFactor <> 1 Then
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual(GREEK_PHI, "Corrosion", Math.Round(dblCorrosionFactor, 3), " adjustment factor due to corrosion loss")
                            HRES.MyPlates(CheckPlateAcutual).CAPSTR(MyN) *= dblCorrosionFactor
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMultiply("Qstr", "ULT.PL" & CStr(CheckPlateAcutual + 1), GREEK_PHI, "Corrosion", "Qstr", "ULT.PL" & CStr(CheckPlateAcutual + 1), Math.Round(HRES.MyPlates(CheckPlateAcutual).CAPSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " structural plate capacity")
                        End If

                        ' Compression is capped by the plate's structural capacity Qs.
                        QDES_PLATE = Math.Min(QDES_PLATE, H.MyPlates(j).Qs)
                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMinComma("Ultimate Plate Capacity Qcomp", "ULT.Crit", "Qstr", "ULT.PL" & CStr(CheckPlateAcutual + 1), "Q", "ULT.PL." & CStr(CheckPlateAcutual + 1) & ".Comp", Math.Round(QDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                        'Uplift cone resistance
                        If HA.UpliftConeMethod >= 0 AndAlso j = H.Nhelix - 1 Then 'no need to repeat for every plate
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleText("Examine cone weight resistance for top plate:")
                            dblUplift_CONE_RESISTANCE = ConeWedgeWeightResistance(HRES.MyPlates(CheckPlateAcutual), HP, DS1, MyN, MySoils, tempUserCode, HA, P3)
                            If HA.UpliftDiameterMethod > 0 Then HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleText("Cone size limited to " & HA.UpliftDiameterLimit & " times plate diameters.")
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_SimpleEqual("Q", "ULT.CONE.TENSION", Math.Round(dblUplift_CONE_RESISTANCE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " cone resistance")
                            'reduce the plate capacity if it is larger than the cone capacity due to overlapping
                            If dblUplift_CONE_RESISTANCE < TenDES_PLATE Then HRES.MyPlates(CheckPlateAcutual).CAPGEOULT_TENS(MyN) = dblUplift_CONE_RESISTANCE
                            TenDES_PLATE = Math.Min(TenDES_PLATE, dblUplift_CONE_RESISTANCE)
                            HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMinComma("Q", "ULT.PL." & CStr(CheckPlateAcutual + 1) & ".Tension", "Q", "ULT.PL." & CStr(CheckPlateAcutual + 1) & ".Tension", "Q", "ULT.CONE.TENSION", Math.Round(TenDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " min.")
                        End If
                        ' Tension is also capped by the plate's structural capacity.
                        TenDES_PLATE = Math.Min(TenDES_PLATE, H.MyPlates(j).Qs)

                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterMinComma("Ultimate Plate Capacity Qtension", "ULT.Crit", "Qstr", "ULT.PL" & CStr(CheckPlateAcutual + 1), "Q", "ULT.PL." & CStr(CheckPlateAcutual + 1) & ".Tension", Math.Round(TenDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                        ' Each plate recomputes the factor when the code set's sixth option is
                        ' active.
                        If tempUserCode.IsActive6 Then GammaGeneral = 1 / tempUserCode.Reinforcements(1).Return_TipResist(MyTempSoil.SoilType, 1)

                        ' Design values = ultimate / factor, e.g. 180 / 2 = 90.
                        Dim CompDES_PLATE As Double = QDES_PLATE / GammaGeneral
                        Dim TenDES_PLATE_circ As Double = TenDES_PLATE / GammaGeneral

                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterFractionExtended("Design plate capacity Q", "PL." & CStr(CheckPlateAcutual + 1) & ".DES.COMP", "Qcomp", "ULT.Crit", "", GREEK_GAMMA, "Bearing.DES", "", Math.Round(CompDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(QDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(GammaGeneral, 3))
                        HRES.MyPlates(CheckPlateAcutual).MyXML(MyN).Add_TwoParameterFractionExtended("Design plate capacity Q", "PL." & CStr(CheckPlateAcutual + 1) & ".DES.TENSION", "Qtension", "ULT.Crit", "", GREEK_GAMMA, "Bearing.DES", "", Math.Round(TenDES_PLATE_circ, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(TenDES_PLATE, MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(GammaGeneral, 3))

                        ' Both directions are stored per plate, but only the compression design
                        ' value is added to QDES.
                        HRES.MyPlates(CheckPlateAcutual).CAPGEO(MyN) = CompDES_PLATE
                        HRES.MyPlates(CheckPlateAcutual).CAPGEO_TENS(MyN) = TenDES_PLATE_circ
                        QDES = QDES + CompDES_PLATE
                    Next
                End If
            End If

            ' The result is the torque-capped value, or the tip plus the summed plate compression
            ' design capacities.
            Return QDES
        End Function


    End Class
End Module
