Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ' Helical_Pile.GeneralType of the plate base without a shaft: 0 is the non-helical pile,
        ' and 1, 2, 3 and 5 are the types that take shaft friction; the plate is the one left.
        Private Enum HP_Type
            Plate_NLP = 4
        End Enum
#Region "Settlement Analysis"

        ''' <summary>
        ''' Builds the load–settlement curve of a plate pile with non-helical sections for index
        ''' MyN. It sets up the tip plate curve, one t-z curve and one axial stiffness per shaft
        ''' element, then iterates them into HRES.PYresponse(MyN).
        ''' </summary>
        Public Sub PerformSettlementAnalysis_PlateModeNH(ByRef MyN As Integer,
                                                      ByRef DS1 As SummaryTableBuilder.DesignSection,
                                                      ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                      ByRef MyB As BoringHelpers.Boring,
                                                      ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                      ByRef OptPerformTension As Boolean,
                                                      ByRef HP As Helical_Pile,
                                                      ByRef HA As Helical_Analysis_Settings,
                                                      ByRef HRES As HelicalPileResults)
            'Analysis point distance data
            Dim xA As Double = HP.Z - (HP.Lfree + HP.Lfix) * Math.Sin(HP.Angle * Math.PI / 180)
            ' The names cross the axes: xA is built from HP.Z and compared with the Z coordinates,
            ' yA from HP.X and compared with X, zA from HP.Y and compared with Y. The point lies
            ' (Lfree + Lfix) back along the pile axis, with Angle and AnglePlan in degrees. For
            ' example, Angle = 90 and Lfree + Lfix = 2 give xA = Z - 2 and yA ≈ X.
            Dim yA As Double = HP.X - (HP.Lfree + HP.Lfix) * Math.Cos(HP.Angle * Math.PI / 180) * Math.Cos(ToRadians(HP.AnglePlan))
            Dim zA As Double = HP.Y - (HP.Lfree + HP.Lfix) * Math.Cos(ToRadians(HP.Angle)) * Math.Sin(ToRadians(HP.AnglePlan))

            Dim tipLIDX As Integer
            'HP.Location of the MyPlates in the main HP MyPlates array

            Dim noPoints As Integer = 10
            Dim noPointsSS As Integer = 10
            Dim NTYPE As Integer
            Dim yInput() As Double

            '----Define the Tip Plates Nonlinear Response
            Dim numb As Integer = 0 'Take the Tip Pile Section as the Average section.

            ' numb = 0 gives a one-element array, so a single tip response is combined with the
            ' shaft.
            Dim AddTipRes(numb) As PYresponse
            Dim PNT As Double
            Dim ptip As Double
            Dim Ptipult As Double
            Dim TipNLresponse As Integer = 1
            ' Past pressure is only switched on for compression; the tension branch leaves it at
            ' zero.
            Dim PastPressure As Double = 0 'When the past pressure should be considered in shaft friction, different than zero (shaft effective pressure).
            Dim ConsiderPastPressure As Boolean = False
            Dim DisturbanceRatio As Double = 1

            '-------Calculate Plate(s) Response 
            If OptPerformTension = True Then ' Calculate the Tension Branch of PY Curves
                ptip = HRES.MyTipPlate.CAPGEOULT_TENS(MyN)
                Ptipult = HRES.MyTipPlate.Ah
                TipNLresponse = -1
            Else
                ConsiderPastPressure = True
                PastPressure = HRES.MyTipPlate.ReturnNetPastPressure(MyN)
                If HA.ConsiderDisturbanceEffects = True Then
                    If CodeTables.PileHandler IsNot Nothing Then DisturbanceRatio = CodeTables.PileHandler.Return_Installation_Distrurbance_EL(0)
                End If
                If HA.ConsiderCustomTipResponse = True Then
                    ' This check comes after the disturbance lookup, so a custom tip response
                    ' replaces any installation disturbance ratio. In tension neither applies and
                    ' the ratio stays 1.
                    DisturbanceRatio = HA.mTipElasticResponse
                End If
                ptip = HRES.MyTipPlate.CAPGEOULT(MyN)
                Ptipult = HRES.MyTipPlate.Ah
            End If

            ' The exponent is floored at 0.99. For example, EXPTIP = 0.5 builds the curve with
            ' 0.99, while EXPTIP = 1.5 is used as given.
            PassPtoPYresponse(AddTipRes(0), ptip, noPoints, Math.Max(HP.EXPTIP, 0.99), ConsiderPastPressure, PastPressure)

            'Add to the AddTipRes the Bearing object with the parameters of calculatrion.
            SetPYresponse_Plate(MyN, AddTipRes(0), HRES.MyTipPlate, ptip, Ptipult, DisturbanceRatio, HA, tipLIDX, True, ConsiderPastPressure, PastPressure, HP)


            'Return Plate Reponse to Main Object.
            GeometryHelpers.Array_Copy(AddTipRes(0).P, HRES.MyTipPlate.MyPY(MyN).P, -1)
            ' The tip curve is stored on the tip plate for this index MyN before the shaft is
            ' processed, so later readers of MyPY(MyN) see the final tip response.
            GeometryHelpers.Array_Copy(AddTipRes(0).y, HRES.MyTipPlate.MyPY(MyN).y, -1)

            'Includes all StressPoints in the ShaftResponse.
            'Stresspoints > PER points
            Dim NumOfShaftPoints As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)
            Dim I As Integer
            ' Z has NumOfShaftPoints + 1 points, so there is one element per pair of neighbouring
            ' points. For example, Z(0..8) gives 8 elements, ShaftResponse(0..7). An upper bound
            ' of 0 gives empty arrays, and the loop does not run.
            Dim ShaftResponse(0 To NumOfShaftPoints - 1) As PYresponse   'zero based (8m-->points 1,2,3,4,5,6,7,8)


            Dim j As Integer = -1
            Dim Pz As Double '<-------------- Vertical Stress
            Dim pShaftFriction As Double
            Dim fShaftFriction As Double
            Dim ShaftElasticModulus As Double 'Shaft Elastic Modulus

            Dim EA(0 To NumOfShaftPoints - 1) As Double

            Dim SS1 As Double, SS2 As Double
            Dim Dmax As Double

            'Get the equivalent diameter of the Helical Pile Shaft---------
            '------------------------------------------------------

            For I = NumOfShaftPoints To 1 Step -1
                j += 1

                '       'Penetration at the upper point of a psi-z element (not at the middle of the element-add a correction)
                Pz = 0
                ' Pz is reset for every element, so after the integration it carries only this
                ' element's friction plus whatever the integration leaves in it, not a running
                ' total down the shaft.
                pShaftFriction = 0

                '       'Define the mobilized penetration 
                SS1 = HRES.StressPoints(MyN).PER(I - 1)
                SS2 = HRES.StressPoints(MyN).PER(I)

                ' The mobilized value is the mean of the two end points. For example, PER 20 and
                ' 30 give 25.
                fShaftFriction = 0.5 * (SS1 + SS2)

                'Integrate the soil resistance between stresspoint[i] and stresspoint[i+1] and distribute it to the length of each point
                pShaftFriction = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), I - 1, I, fShaftFriction, Pz)
                Pz = Pz + pShaftFriction

                '       'Create the t-z response of the soil layer
                PassPtoPYresponse(ShaftResponse(j), pShaftFriction, noPointsSS, Math.Max(HP.EXPShaft, 0.99), False, 0)

                'Add to the ShaftResponse(j) the Bearing object with the parameters of calculatrion.

                'Shaft Modulus of Elasticity
                ShaftElasticModulus = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(I), HRES.StressPoints(MyN).SVeff(I - 1), True) / 2 * (1 + HRES.StressPoints(MyN).SL(I).PoissonRatio)

                ' Both branches pass the same arguments to SetPYresponse_ShaftFriction; only the
                ' elevation reference noted in each differs. Elements with no positive friction
                ' keep only the curve from PassPtoPYresponse.
                If HP.GeneralType = 1 Or HP.GeneralType = 2 Or HP.GeneralType = 3 Or HP.GeneralType = 5 Then
                    'HP.Z = Ground surface at Top of Pile-EEL= Elevation at shaft support
                    If pShaftFriction > 0.0 Then
                        'Shaft Diameter
                        Dmax = HRES.StressPoints(MyN).D_Shaft(I)
                        Dmax = Math.Max(Dmax, HRES.StressPoints(MyN).D_FINS(I))

                        SetPYresponse_ShaftFriction(ShaftResponse(j),
                                                    ShaftElasticModulus,
                                                    fShaftFriction,
                                                    Dmax,
                                                    HA.FL_ShaftFricResistFactor,
                                                    pShaftFriction,
                                                    Pz,
                                                    DS1.ProjectInfo,
                                                    HP.MyPlates(0).D,
                                                    HA.Settlement_Shaft_EXP,
                                                    HA.Settlement_Shaft_RM,
                                                    HRES.StressPoints(MyN).SL(I).Model,
                                                    HRES.StressPoints(MyN).SL(I).UseStrainSoftening,
                                                    HRES.StressPoints(MyN).SL(I),
                                                    Dmax,
                                                    HA:=HA, HP:=HP)

                    End If
                Else
                    'HP.Z = Ground surface at Top of pile-EEL = Elevation at bottom of pile
                    If pShaftFriction > 0 Then
                        '--------------------The soil tangent modulus
                        'Shaft Diameter
                        Dmax = HRES.StressPoints(MyN).D_Shaft(I)
                        Dmax = Math.Max(Dmax, HRES.StressPoints(MyN).D_FINS(I))


                        SetPYresponse_ShaftFriction(ShaftResponse(j),
                                                    ShaftElasticModulus,
                                                    fShaftFriction,
                                                    Dmax,
                                                    HA.FL_ShaftFricResistFactor,
                                                    pShaftFriction,
                                                    Pz,
                                                    DS1.ProjectInfo,
                                                    HP.MyPlates(0).D,
                                                    HA.Settlement_Shaft_EXP,
                                                    HA.Settlement_Shaft_RM,
                                                    HRES.StressPoints(MyN).SL(I).Model,
                                                    HRES.StressPoints(MyN).SL(I).UseStrainSoftening,
                                                    HRES.StressPoints(MyN).SL(I),
                                                    Dmax,
                                                    HA:=HA, HP:=HP)

                    End If
                End If

                '-------------------POS for Shaft Response
                ShaftResponse(j).POS = Math.Sqrt((HRES.StressPoints(MyN).X(I - 1) - yA) ^ 2 +
                                                 (HRES.StressPoints(MyN).Z(I - 1) - xA) ^ 2 +
                                                 (HRES.StressPoints(MyN).Y(I - 1) - zA) ^ 2)



                'Calculate the Nonhelical Pile response - Without settlement analysis----------------------------
                '-----------------------------------------------------------------------------------------------

                If Pz > 0 Then
                    '-------------Assign the correct NonHelical section for the current stress point of PER
                    'Find the current Nonhelical pile secton for stress point (i)
                    Call StressPointDistanceFromPileStart(HP, HRES.StressPoints(MyN), I - 1)

                    'Get the Pile Section averge EA for the current Mystre point--Nonhelical Pile sections can be a different 
                    'Material consitution

                    If HP.Li(HRES.StressPoints(MyN).Lid(I - 1)).IsTampered = True Then
                        ' For a tapered section, az becomes the local diameter over the nominal
                        ' diameter. For example, 0.3 / 0.4 = 0.75, which rescales the section
                        ' passed to Kaxial_NH.
                        Dim az As Single = ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(I - 1)).getD(HRES.StressPoints(MyN).percentageL(I - 1), HP.Li(HRES.StressPoints(MyN).Lid(I - 1)).PreviousSection)
                        az = az / ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(I - 1)).getD
                        ' Pz is passed as the length argument of Kaxial_NH, so EA(j) holds EA /
                        ' (Pz * ConvLD). The Pz > 0 guard above keeps that divisor positive, and
                        ' elements with Pz <= 0 keep EA(j) = 0.
                        EA(j) = Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(I - 1)), Pz, DS1.ProjectInfo, NTYPE, True, az)
                    Else
                        EA(j) = Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(I - 1)), Pz, DS1.ProjectInfo, NTYPE)
                    End If
                End If

            Next

            '----Identify the Yinput in reference with the Total Point=10-Assign the correct yinput to the Array AddTipRes
            Call SetYinputForPYresponse(AddTipRes, ShaftResponse, noPointsSS, yInput)

            'Section start
            '8. Perform Iterations for the Nonhelical Pile Groups and HP Pile.
            '------------------------------------------------------------------
            Call IterateSettlementsDetailedMethod(HRES.PYresponse(MyN), AddTipRes, ShaftResponse, EA, PNT, yInput, False, 25)

            ' The iteration works with positive displacements; in tension the settlements are
            ' negated afterwards, so uplift is reported as negative y.
            If OptPerformTension = True Then
                GeometryHelpers.Array_Multiply(HRES.PYresponse(MyN).y, -1)
            End If

        End Sub 'PerforrmSettlementAnalysis_PlateMode

        ''' <summary>
        ''' Same procedure as the plate mode, but the pile section response comes from
        ''' StressPoints.PYpileSTR rather than an EA per element.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_NonLinearPileSection(ByRef MyN As Integer,
                                                      ByRef DS1 As SummaryTableBuilder.DesignSection,
                                                      ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                      ByRef MyB As BoringHelpers.Boring,
                                                      ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                      ByRef OptPerformTension As Boolean,
                                                      ByRef HP As Helical_Pile,
                                                      ByRef HA As Helical_Analysis_Settings,
                                                      ByRef HRES As HelicalPileResults)
            'Analysis point distance data
            Dim xA As Double = HP.Z - (HP.Lfree + HP.Lfix) * Math.Sin(HP.Angle * Math.PI / 180)
            Dim yA As Double = HP.X - (HP.Lfree + HP.Lfix) * Math.Cos(HP.Angle * Math.PI / 180) * Math.Cos(ToRadians(HP.AnglePlan))
            Dim zA As Double = HP.Y - (HP.Lfree + HP.Lfix) * Math.Cos(ToRadians(HP.Angle)) * Math.Sin(ToRadians(HP.AnglePlan))

            Dim tipLIDX As Integer = 3
            'HP.Location of the MyPlates in the main HP MyPlates array

            Dim noPoints As Integer = 10
            Dim noPointsSS As Integer = 10
            ' Here noPointsSS sizes the tip curve and the shaft elements use noPoints. Plate_NLP
            ' therefore gets a 200-point tip curve against 10-point shaft curves.
            If HP.GeneralType = HP_Type.Plate_NLP Then noPointsSS = 200
            Dim yInput() As Double

            '----Define the Tip Plates Nonlinear Response
            Dim numb As Integer = 0 'Take the Tip Pile Section as the Average section.

            ' These are the compression values. In tension, ptip and Ptipult are replaced from the
            ' first plate, with Ah taken from HP rather than from HRES.
            Dim ptip As Double = HRES.MyTipPlate.CAPGEOULT(MyN)
            Dim Ptipult As Double = HRES.MyTipPlate.Ah
            Dim Dtip As Double = HRES.MyTipPlate.D
            Dim ShaftEXP As Double = HA.Settlement_Shaft_EXP
            Dim ShaftRM As Double = HA.Settlement_Shaft_RM
            Dim AddTipRes(numb) As PYresponse
            Dim PastPressure As Double = 0 'When the past pressure should be considered in shaft friction, different than zero (shaft effective pressure).
            Dim ConsiderPastPressure As Boolean = False
            Dim DisturbanceRatio As Double = 1

            '-------Calculate Plate(s) Response 
            If OptPerformTension = True Then ' Calculate the Tension Branch of PY Curves
                ptip = HRES.MyPlates(0).CAPGEOULT_TENS(MyN)
                Ptipult = HP.MyPlates(0).Ah
            Else
                ConsiderPastPressure = True
                PastPressure = HRES.MyTipPlate.ReturnNetPastPressure(MyN)
                If HA.ConsiderDisturbanceEffects = True Then
                    If CodeTables.PileHandler IsNot Nothing Then DisturbanceRatio = CodeTables.PileHandler.Return_Installation_Distrurbance_EL(0)
                End If
                If HA.ConsiderCustomTipResponse = True Then
                    DisturbanceRatio = HA.mTipElasticResponse
                End If
            End If
            ' The exponent is fixed at 0.99 here instead of using HP.EXPTIP.
            PassPtoPYresponse(AddTipRes(0), ptip, noPointsSS, 0.99, ConsiderPastPressure, PastPressure)

            'Add to the AddTipRes the Bearing object with the parameters of calculatrion.
            SetPYresponse_Plate(MyN, AddTipRes(0), HRES.MyTipPlate, ptip, Ptipult, DisturbanceRatio, HA, tipLIDX, True, ConsiderPastPressure, PastPressure, HP)


            'Return Plate Reponse to Main Object.
            GeometryHelpers.Array_Copy(AddTipRes(0).P, HRES.MyTipPlate.MyPY(MyN).P, -1)
            GeometryHelpers.Array_Copy(AddTipRes(0).y, HRES.MyTipPlate.MyPY(MyN).y, -1)

            'Includes all StressPoints in the ShaftResponse.
            'Stresspoints > PER points
            Dim NumOfShaftPoints As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)
            Dim I As Integer
            Dim ShaftResponse(0 To NumOfShaftPoints - 1) As PYresponse   'zero based (8m-->points 1,2,3,4,5,6,7,8)


            Dim j As Integer = -1
            Dim Pz As Double '<-------------- Vertical Stress
            Dim pShaftFriction As Double
            Dim fShaftFriction As Double
            Dim ShaftElasticModulus As Double 'Shaft Elastic Modulus

            Dim EA As Double

            Dim SS1 As Double, SS2 As Double
            Dim TempY As Double = 0
            Dim Dmax As Double

            'Get the equivalent diameter of the Helical Pile Shaft---------
            '------------------------------------------------------

            For I = NumOfShaftPoints To 1 Step -1
                j += 1

                '       'Penetration at the upper point of a psi-z element (not at the middle of the element-add a correction)
                Pz = 0
                pShaftFriction = 0

                '       'Define the mobilized penetration 
                SS1 = HRES.StressPoints(MyN).PER(I - 1)
                SS2 = HRES.StressPoints(MyN).PER(I)

                fShaftFriction = 0.5 * (SS1 + SS2)

                'Integrate the soil resistance between stresspoint[i] and stresspoint[i+1] and distribute it to the length of each point
                pShaftFriction = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), I - 1, I, fShaftFriction, Pz)
                TempY = TempY + pShaftFriction

                '       'Create the t-z response of the soil layer
                PassPtoPYresponse(ShaftResponse(j), pShaftFriction, noPoints, 0.99, False, 0)

                'Add to the ShaftResponse(j) the Bearing object with the parameters of calculatrion.

                'Shaft Modulus of Elasticity
                ShaftElasticModulus = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(I), HRES.StressPoints(MyN).SVeff(I - 1), True) / 2 * (1 + HRES.StressPoints(MyN).SL(I).PoissonRatio)


                If pShaftFriction > 0.0 Then
                    'Shaft Diameter
                    Dmax = HRES.StressPoints(MyN).D_Shaft(I)
                    Dmax = Math.Max(Dmax, HRES.StressPoints(MyN).D_FINS(I))

                    SetPYresponse_ShaftFriction(ShaftResponse(j),
                                                ShaftElasticModulus,
                                                fShaftFriction,
                                                Dmax,
                                                tipLIDX,
                                                pShaftFriction,
                                                Pz,
                                                DS1.ProjectInfo,
                                                Dtip,
                                                ShaftEXP,
                                                ShaftRM,
                                                HRES.StressPoints(MyN).SL(I).Model,
                                                HRES.StressPoints(MyN).SL(I).UseStrainSoftening,
                                                HRES.StressPoints(MyN).SL(I),
                                                Dmax,
                                                HA,
                                                HP)

                End If


                '-------------------POS for Shaft Response
                ShaftResponse(j).POS = Math.Sqrt((HRES.StressPoints(MyN).X(I - 1) - yA) ^ 2 +
                                                 (HRES.StressPoints(MyN).Z(I - 1) - xA) ^ 2 +
                                                 (HRES.StressPoints(MyN).Y(I - 1) - zA) ^ 2)


            Next

            '----Identify the Yinput in reference with the Total Point=10-Assign the correct yinput to the Array AddTipRes
            Dim IsPlateBaseNoShaft As Boolean = False
            ' IsPlateBaseNoShaft is True only for Plate_NLP, and Plate_NLP takes the other branch
            ' below, so the detailed routine always receives False.
            If HP.GeneralType = HP_Type.Plate_NLP Then IsPlateBaseNoShaft = True
            Call SetYinputForPYresponse(AddTipRes, ShaftResponse, noPointsSS, yInput)

            'Section start
            '8. Perform Iterations for the Nonhelical Pile Groups and HP Pile.
            '------------------------------------------------------------------
            If HP.GeneralType = HP_Type.Plate_NLP Then
                Call IterateSettlementsPlateBaseNoShaft_NLstrSECTION(HRES.PYresponse(MyN), AddTipRes, ShaftResponse, HRES.StressPoints(MyN).PYpileSTR, EA, yInput, False, 25)
            Else
                Call IterateSettlementsDetailedMethod_NLstrSECTION(IsPlateBaseNoShaft, HRES.PYresponse(MyN), AddTipRes, ShaftResponse, HRES.StressPoints(MyN).PYpileSTR, EA, yInput, False, 25)
            End If
        End Sub 'PerforrmSettlementAnalysis_NonLinearPileSection

        ''' <summary>
        ''' Returns the axial stiffness EA / (tempL * ConvLD). For example, EA = 2,000,000 with
        ''' tempL = 10 and ConvLD = 1 gives 200,000. A zero tempL gives an infinite or NaN result,
        ''' since the division is in Double.
        ''' </summary>
        Public Shared Function Kaxial_NH(ByRef NH As Object, ByRef tempL As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LoadType As Integer, Optional ByVal nonprismatic As Boolean = False, Optional ByVal rescalefactor As Single = 1) As Double
            '*----------------------------------------------------*
            Dim currSection As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
            'For nonprismatic piles, we should take into consideration the section transition area, in contrast with the point
            If nonprismatic = True Then
                ' NH is late-bound, so getConcreteSection is resolved at run time and must exist
                ' on the object passed in. The section created above is replaced here in both
                ' branches.
                currSection = NH.getConcreteSection(True, rescalefactor)
            Else
                currSection = NH.getConcreteSection()
            End If

            'Parameters may changed when we are doing axial design (concrete fatigue)
            If currSection.RebarMatIndex > ModMain.RebarSteel.GetUpperBound(0) Then
                currSection.RebarMatIndex = ModMain.RebarSteel.GetUpperBound(0)
            End If
            If currSection.ConcMatIndex > ModMain.Concrete.GetUpperBound(0) Then
                currSection.ConcMatIndex = ModMain.Concrete.GetUpperBound(0)
            End If
            If currSection.TimberMatIndex > ModMain.Timber.GetUpperBound(0) Then
                currSection.TimberMatIndex = ModMain.Timber.GetUpperBound(0)
            End If

            Kaxial_NH = currSection.GetEA(MyI, LoadType, CountryLookup.Project3D) / (tempL * MyI.ConvLD)
        End Function 'Kaxial NonHelical Pile

        ''' <summary>
        ''' Same clamping as Kaxial_NH, but returns EA itself without dividing by a length.
        ''' </summary>
        Public Shared Function Get_EA(ByRef NH As Object, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LoadType As Integer, Optional ByVal nonprismatic As Boolean = False, Optional ByVal rescalefactor As Single = 1, Optional ByVal SEC As SectionModule.ConcreteSection = Nothing) As Double
            '*----------------------------------------------------*
            Dim currSection As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
            'For nonprismatic piles, we should take into consideration the section transition area, in contrast with the point
            If nonprismatic = True Then
                currSection = NH.getConcreteSection(True, rescalefactor)
            Else
                currSection = NH.getConcreteSection()
            End If

            'Parameters may changed when we are doing axial design (concrete fatigue)
            If currSection.RebarMatIndex > ModMain.RebarSteel.GetUpperBound(0) Then
                currSection.RebarMatIndex = ModMain.RebarSteel.GetUpperBound(0)
            End If
            If currSection.ConcMatIndex > ModMain.Concrete.GetUpperBound(0) Then
                currSection.ConcMatIndex = ModMain.Concrete.GetUpperBound(0)
            End If
            If currSection.TimberMatIndex > ModMain.Timber.GetUpperBound(0) Then
                currSection.TimberMatIndex = ModMain.Timber.GetUpperBound(0)
            End If

            Dim KF As Double = currSection.GetEA(MyI, LoadType, CountryLookup.Project3D)
            Dim tmpSec As Integer = 0
            SEC = New ConcreteSection(tmpSec)
            currSection.Copy(SEC)

            Return KF
        End Function
#End Region


    End Class

End Module
