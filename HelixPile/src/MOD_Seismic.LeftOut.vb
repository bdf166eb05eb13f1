' Adds seismic earth pressures and hydrodynamic pressures for one stage to a wall's per-node
' earthquake arrays. Each step is written to a running text echo, and optionally to formula
' records. Calculate_Seismic_Pres turns the stage's horizontal acceleration toward the wall
' direction, calls Calculate_Seismic_PresBase, then writes the original accelerations back to the
' stage and to the design section's stage entry. Calculate_Seismic_PresBase picks a soil pressure
' method from the stage settings, runs the hydrodynamic step, scales both results by the first
' code case's earthquake factor and accumulates them into EarthquakeAc and EarthquakeAd for column
' MyN. KAE_R_SHI and KEFF_R_SHI give Richards-Shi coefficients from friction, cohesion,
' accelerations and vertical stress.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator
        ''' <summary>
        ''' Runs only when the plan resultant of EQ_ax and EQ_ay is non-zero, so a vertical
        ''' acceleration alone never starts the calculation. The three accelerations are saved first
        ''' because the stage's own fields are handed to Rotate_Coordinates, and they are written
        ''' back after the base call so that later walls start from the same values.
        ''' </summary>
        Public Shared Sub Calculate_Seismic_Pres(ByRef MyN As Integer,
                                                  ByRef MyW As WallAnalysis.WallSolver,
                                                  ByVal ST As StageListHelpers.StageSettings,
                                                  ByRef MyB As BoringHelpers.Boring,
                                                  ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                  ByVal IncludeOnlyHydrodynamicB As Boolean,
                                                  ByRef tempECHO As String,
                                                  ByRef DS As SummaryTableBuilder.DesignSection,
                                                  ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                  ByRef OptRecordXML As Boolean,
                                                  ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                  ByRef MyScratch As FileUtilities.LogFile,
                                                  ByRef P3 As CountryLookup.ProjectModel)
            '=================================================
            '   beta version!!!  for ver 5.1
            'This sub calculates seismic pressures for a WDD wall without analysis 
            '=================================================
            If Sqrt(ST.EQ_ax ^ 2 + ST.EQ_ay ^ 2) <> 0 Then
                Dim tempaX As Double = ST.EQ_ax
                Dim tempaY As Double = ST.EQ_ay
                Dim tempaZ As Double = ST.EQ_az

                Dim tempP As New SlabReinforcement.SlabPoint

                ' Direction of the acceleration vector in plan, measured from the X axis about the
                ' origin.
                Dim ANGLE_NODE1 As Double = GeometryHelpers.FindAnglefromX(
                                            ST.EQ_ax, ST.EQ_ay, 0, 0)
                ' The wall direction is read from MyW.RES.Thickness, and the rotation by the
                ' difference between the two angles lines the acceleration up with it.
                Dim ANGLE_WALL As Double = MyW.RES.Thickness
                Rotate_Coordinates(ST.EQ_ax, ST.EQ_ay, 0, 0, ANGLE_WALL - ANGLE_NODE1)


                ' A wall is processed only when the angle between wall and acceleration is under
                ' about 84.26 degrees, where its cosine is 0.1. For example, a 60 degree
                ' difference (cos 0.5) is processed, while 85 degrees (cos 0.087) is skipped, and
                ' in that case the restore below does not run either.
                If Cos(ANGLE_WALL - ANGLE_NODE1) > 0.1 Then
                    ' A DR_SIDE of -1 takes the zero-or-negative branch in the side checks of the
                    ' base routine. True for PassSeismicToStageB makes it store the thrust totals
                    ' in ST.EQ_Factor1 and EQ_Factor2. Any exception from the base call is
                    ' swallowed here, so the restore that follows still runs.
                    Try
                        Calculate_Seismic_PresBase(
                                          MyN, -1, MyW, ST, DS.Water, DS.ProjectInfo, MyB, tempUserCode, IncludeOnlyHydrodynamicB, tempECHO, True, DS, DS.UseCustomLineMode,
                                          MySoils,
                                          vbTab, OptRecordXML, MyXML, MyScratch, P3)

                    Catch ex As Exception
                    End Try
                    ' The saved accelerations go back into both ST and DS.Stages(MyN), so both
                    ' hold the values they had before the rotation.
                    ST.EQ_ax = tempaX
                    ST.EQ_ay = tempaY
                    ST.EQ_az = tempaZ
                    DS.Stages(MyN).EQ_ax = tempaX
                    DS.Stages(MyN).EQ_ay = tempaY
                    DS.Stages(MyN).EQ_az = tempaZ
                End If
            End If 'earthquake

        End Sub
        ''' <summary>
        ''' Per-stage routine. Nothing is done unless ST.EQ_Use is set. A DR_SIDE of zero or less
        ''' takes the first branch in every side check here (True for SingleStageSurfaceAlpha), and
        ''' a positive value takes the other.
        ''' </summary>
        Public Shared Sub Calculate_Seismic_PresBase(
                                                  ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyB As BoringHelpers.Boring, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal IncludeOnlyHydrodynamicB As Boolean,
                                            ByRef tempECHO As String, ByVal PassSeismicToStageB As Boolean,
                                                ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                ByRef MySpaceS As String,
                                            ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyScratch As FileUtilities.LogFile, ByRef P3 As CountryLookup.ProjectModel)
            '=================================================
            '   beta version!!!  for ver 5.1
            ' *** Python Version Ready
            'This sub calculates seismic pressures for a WDD wall without analysis 
            '=================================================
            Dim I As Integer
            ' Starts True and is handed by reference to CALC_EQ_Wood only.
            Dim MyChangedFlag As Boolean = True
            Dim Kae As Double
            ' Both stage factors are zeroed first, so a failure further on leaves them at zero
            ' rather than holding an earlier value.
            If PassSeismicToStageB Then
                ST.EQ_Factor1 = 0
                ST.EQ_Factor2 = 0
            End If
            Dim HydroFlag As Double = 1
            ' HydroFlag carries the pervious/impervious choice to the hydrodynamic step: -1 uses
            ' Eurocode 8 permeability limits, 0 treats all soils as impervious and 1 treats them
            ' as pervious.
            HydroFlag = ST.EQ_kFlag
            If ST.EQ_Use Then
                'Έλεγχος  για το αν οι σεισμικές επιταχύνσεις ορίζονται σύμφωνα με κανονισμό
                If ST.EQ_WallIsRigid = False Then
                    'SEMI-RIGID METHOD
                    If ST.EQ_UseCodeAx Then
                        ' Called before the values are echoed and recorded, so the lines below
                        ' print whatever ST holds after this call.
                        Seismic_BuildingCodeAx(MyW, ST, MyI.UnitSystem, ST.EQ_CodeIndex)
                    End If
                    tempECHO &= MySpaceS & "*Stage " & MyN & ", Wall " & MyW.RES.x _
                & ", SEISMIC Ax= " & Math.Round(ST.EQ_ax, 5) _
                & " g, Az= " & Math.Round(ST.EQ_az, 5) & "g" & vbCrLf & vbCrLf

                    If OptRecordXML Then
                        MyXML.Add_SimpleText(" ")
                        MyXML.Add_SimpleText("Examine seismic pressures for stage: " & ST.Name & " and wall: " & MyW.RES.x)
                        MyXML.Add_SimpleEqual("A", "x", Math.Round(ST.EQ_ax, 5), "g (horizontal acceleration)")
                        MyXML.Add_SimpleEqual("A", "z", Math.Round(ST.EQ_az, 5), "g (vertical acceleration)")
                    End If
                    ' In hydrodynamic-only mode the soil method is skipped and the stage's
                    ' EarthquakeAc and EarthquakeAd columns are cleared at every node, so only the
                    ' hydrodynamic share is added further on.
                    If IncludeOnlyHydrodynamicB Then
                        For I = 0 To MyW.EarthquakeAc.GetUpperBound(0)
                            MyW.EarthquakeAc(I, MyN) = 0
                            MyW.EarthquakeAd(I, MyN) = 0
                        Next

                    Else

                        ' Only EQ_Method values 0, 1, 3, 4, 5, 6, 7 and 8 have branches. Any other
                        ' value adds no soil seismic pressure and writes no method line, while the
                        ' hydrodynamic step still runs.
                        Select Case ST.EQ_Method
                            Case 0
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH SEMIRIGID METHOD" & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads with semirigid method:")
                                End If
                                Seismic_SEMIRIGID(MyN, DR_SIDE, MyW, ST, GWT, MyI, tempECHO, MySpaceS,
                                          OptRecordXML, MyXML)
                                ' The semirigid method makes the hydrodynamic step treat all soils
                                ' as impervious, whatever EQ_kFlag holds.
                                HydroFlag = 0
                            Case 1
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH RICHARDS-SHI METHOD." & vbCrLf
                                tempECHO &= MySpaceS & "*         EQ pressure redistributed as a trapezoid with center as 60% of H." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads with Richards-Shi method:")
                                End If
                                CALC_EQ_R_SHI(MyN, DR_SIDE, MyW, ST, GWT, MyI, tempECHO, MySpaceS)
                            Case 3
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH USER DEFINED PRESSURES." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads with user defined pressures:")
                                End If
                                ' Methods 3 and 6 make the same CALC_EQ_USER call and differ only
                                ' in the text they record.
                                CALC_EQ_USER(MyN, DR_SIDE, MyW, ST, OptRecordXML, MyXML, MyI)
                            Case 4
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH WOOD METHOD (RIGID WALL BEHAVIOR)." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads according to Wood (rigid wall behavior):")
                                End If
                                ' This is the only method call here that also receives MyB,
                                ' tempUserCode, DS and P3.
                                CALC_EQ_Wood(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, MyChangedFlag, tempECHO, DS, UseCustomLineMode, MySpaceS, OptRecordXML, MyXML, P3)
                            Case 5
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH MONONOBE-OKABE." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads according to Mononobe-Okabe method:")
                                End If

                                'ΥΠΟΛΟΓΙΣΜΟΣ ΤΟΥ ΜΕΣΟΥ ΕΦΑΠΤΟΜΕΝΟΥ ΚΑΤΑΚΟΡΥΦΗΣ ΓΩΝΙΑΣ
                                Dim tempB As Boolean
                                ' Kae is used here as a surface angle in radians, not as a
                                ' coefficient. SingleStageSurfaceAlpha fills it, and when it
                                ' returns False the angle is replaced below.
                                If DR_SIDE <= 0 Then
                                    tempB = ModMain.SingleStageSurfaceAlpha(Kae, ST, True)
                                Else
                                    tempB = ModMain.SingleStageSurfaceAlpha(Kae, ST, False)
                                End If
                                If OptRecordXML Then
                                    ' Text is recorded only for EQ_kFlag -1, 0 or 1. The flag
                                    ' itself is passed unchanged to the Mononobe-Okabe routine.
                                    Select Case ST.EQ_kFlag
                                        Case = -1
                                            MyXML.Add_SimpleText("Seismic response for M-O method considers Eurocode 8 permeability limits.")
                                        Case = 0
                                            MyXML.Add_SimpleText("Seismic response for M-O method considers all soils as impervious.")
                                        Case = 1
                                            MyXML.Add_SimpleText("Seismic response for M-O method considers all soils as pervious.")
                                    End Select
                                End If
                                ' When no single surface angle is available, the surface angle at
                                ' the wall face is taken instead. It comes back as Object and is
                                ' converted to Double. The record shows degrees; for example,
                                ' 0.5236 rad prints as about 30 deg.
                                If tempB = False Then
                                    Kae = CType(Seismic_ReturnAverageKaAngle(MyN, ST, MyW, DR_SIDE), Double)
                                    If OptRecordXML Then
                                        MyXML.Add_SimpleEqual("Irregular surface approximate surface angle " & GeometryHelpers.GREEK_ALPHA,
                                                              "sur", Math.Round(Kae * 180 / PI, 3), " deg")
                                    End If
                                End If
                                ' MononobeFormulation 0 selects the EC8 form and 1 the Kraemer
                                ' form. Other values compute no Mononobe-Okabe pressure.
                                Select Case ST.MononobeFormulation
                                    Case 0
                                        CALC_EQ_R_MononobeEC8(MyN, DR_SIDE, MyW, ST, GWT, MyI, ST.EQ_kFlag, Kae, tempECHO, MySpaceS, OptRecordXML, MyXML, P3.Sleeves)
                                    Case 1
                                        CALC_EQ_R_MononobeKraemer(MyN, DR_SIDE, MyW, ST, GWT, MyI, ST.EQ_kFlag, Kae, tempECHO, MySpaceS, OptRecordXML, MyXML, P3.Sleeves)
                                End Select
                            Case 6
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH USER DEFINED PRESSURES." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads with user defined values:")
                                End If
                                CALC_EQ_USER(MyN, DR_SIDE, MyW, ST, OptRecordXML, MyXML, MyI)
                            Case 7
                                tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH USER DEFINED PRESSURES (MANY POINTS)." & vbCrLf
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic soil pressures added as external loads with user defined custom values (many points):")
                                End If

                                Calc_EQ_Custom(MyN, DR_SIDE, MyW, ST)
                            Case 8
                                ' Unlike the other cases, case 8 writes no echo method line. It
                                ' finds the surface angle the same way as case 5 but records no
                                ' permeability text.
                                If OptRecordXML Then
                                    MyXML.Add_SimpleText("Seismic pressures added as external loads with Machairas-Iskander Approach:")
                                End If
                                Dim tempB As Boolean
                                If DR_SIDE <= 0 Then
                                    tempB = ModMain.SingleStageSurfaceAlpha(Kae, ST, True)
                                Else
                                    tempB = ModMain.SingleStageSurfaceAlpha(Kae, ST, False)
                                End If
                                If tempB = False Then
                                    Kae = CType(Seismic_ReturnAverageKaAngle(MyN, ST, MyW, DR_SIDE), Double)
                                    If OptRecordXML Then
                                        MyXML.Add_SimpleEqual("Irregular surface approximate surface angle " & GeometryHelpers.GREEK_ALPHA,
                                                              "sur", Math.Round(Kae * 180 / PI, 3), " deg")
                                    End If
                                End If
                                SeismicCalculations.EquilibriumSolver.CALC_EQ_R_Machairas_Iskander(MyN, DR_SIDE, MyW, ST, GWT, MyI, tempECHO, MySpaceS, Kae, OptRecordXML, MyXML)
                        End Select
                    End If
                Else
                    'AASHTO
                    tempECHO &= MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH WOOD METHOD (RIGID WALL BEHAVIOR)." & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Seismic pressures added as external loads according to Wood (rigid wall behavior):")
                    End If
                    ' A rigid wall always uses Wood's method. The code-based acceleration, the
                    ' stage echo header and the hydrodynamic-only clearing are not applied in this
                    ' branch.
                    CALC_EQ_Wood(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, MyChangedFlag, tempECHO, DS, UseCustomLineMode, MySpaceS, OptRecordXML, MyXML, P3)
                End If
                If OptRecordXML Then
                    MyXML.Add_SimpleText(" ")
                End If

                'Υπολογισμός υδροδυναμικών πιέσεων
                Select Case HydroFlag
                    ' HydroFlag can be 0 here even when EQ_kFlag is not, because the semirigid
                    ' branch resets it. Values other than -1, 0 and 1 write no line.
                    Case -1
                        tempECHO &= MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH AUTO DETECTION BASED ON EC8 PERMEABILITY LIMITS." & vbCrLf
                        If OptRecordXML Then
                            MyXML.Add_SimpleText("Hydrodynamic seismic pressures added as external loads considering Eurocode 8 permeability limits.")
                        End If
                    Case = 0
                        tempECHO &= MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS, ALL SOILS TREATED AS IMPERVIOUS." & vbCrLf
                        If OptRecordXML Then
                            MyXML.Add_SimpleText("Hydrodynamic seismic pressures added as external loads with all soils treated as impervious.")
                        End If
                    Case = 1
                        tempECHO &= MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS, ALL SOILS TREATED AS PERVIOUS." & vbCrLf
                        If OptRecordXML Then
                            MyXML.Add_SimpleText("Hydrodynamic seismic pressures added as external loads with all soils treated as pervious.")
                        End If
                End Select
                Dim PS() As Double
                Dim PW() As Double
                ' PS and PW are declared without size and filled by this call. The code below
                ' takes the upper bound of PS as the last node index N and pairs the entries with
                ' the elevations in MyW.RES.EL.
                CALC_EQ_Hydrodynamic(MyN, HydroFlag, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, PS, PW,
                                     ST.EQ_HydroDynamic_UsePressures, tempECHO, MySoils, DS, UseCustomLineMode, OptRecordXML, MyXML, P3)
                Dim tempFSeq As Double
                Dim T1 As Integer
                Dim N As Integer
                tempFSeq = 1.0#
                ' Scaling, totals and storage all sit in one Try. If PS or PW is empty or an index
                ' fails, the exception is swallowed and the arrays and stage factors keep whatever
                ' had been written before the failure.
                Try
                    tempFSeq = tempUserCode.Cases(0).F_EQ 'η σεισμική πίεση αλλάζει κατά τον ίδιο παράγοντα που αλλάζει και η ενεργητική πίεση
                    N = PS.GetUpperBound(0)
                    ' The hydrodynamic value at the last node N is set to zero before it is used
                    ' in the totals or stored.
                    PW(N) = 0
                    If Not (tempFSeq = 1) Then
                        tempECHO &= MySpaceS & "* SEISMIC SOIL & HYDRODYNAMIC PRESSURES MULTIPLIED BY FACTOR OF " & tempFSeq & vbCrLf
                        If OptRecordXML Then
                            MyXML.Add_SimpleEqual("Seismic soil and hydrodynamic pressures multiplied by FS", "eq", Math.Round(tempFSeq, 3), " ")
                        End If
                    End If
                    ' The accumulated echo goes to the scratch log at this point, before the
                    ' totals and stage arrays are updated.
                    If MyScratch IsNot Nothing Then
                        MyScratch.WriteMSG(tempECHO)
                    End If

                    If PassSeismicToStageB Then
                        Dim sumCS As Double = 0.0#
                        Dim sumCW As Double = 0.0#
                        ' Each pass integrates the segment between nodes T1 and T1+1 with the
                        ' trapezoid rule: the absolute sum of two node values times half the
                        ' elevation drop, times tempFSeq. For example, EL 10 and 8 with values 3
                        ' and 5 and factor 1.2 give 8 × 1.2 × 0.5 × 2 = 9.6. The soil total reads
                        ' EarthquakeAd at the upper node and EarthquakeAc at the lower node before
                        ' this stage's hydrodynamic part is added. The water total pairs PW at the
                        ' upper node with PS at the lower node.
                        For T1 = 0 To N - 1
                            sumCW = sumCW + Abs(PW(T1) + PS(T1 + 1)) * tempFSeq * 0.5 * (MyW.RES.EL(T1) - MyW.RES.EL(T1 + 1))
                            sumCS = sumCS + Abs(MyW.EarthquakeAd(T1, MyN) + MyW.EarthquakeAc(T1 + 1, MyN)) * tempFSeq * 0.5 * (MyW.RES.EL(T1) - MyW.RES.EL(T1 + 1))
                        Next
                        ' EQ_Factor1 receives the soil-based total and EQ_Factor2 the water-based
                        ' total.
                        ST.EQ_Factor1 = sumCS
                        ST.EQ_Factor2 = sumCW
                        If OptRecordXML Then
                            MyXML.Add_SimpleEqual("F", "eq.Soil", Math.Round(sumCS, MyI.RoundF), MyI.UnitS & " (total factored seismic thrust due to soil)")
                            MyXML.Add_SimpleEqual("F", "eq.Water", Math.Round(sumCW, MyI.RoundF), MyI.UnitS & " (total factored hydrodynamic thrust due to soil)")
                        End If
                    End If
                    ' EarthquakeAe and EarthquakeAf are overwritten with the scaled PS and PW.
                    ' EarthquakeAc and EarthquakeAd add the same values to what the soil method or
                    ' the clearing left there, so running this routine twice for one stage adds
                    ' the hydrodynamic part twice.
                    For T1 = 0 To N
                        MyW.EarthquakeAe(T1, MyN) = (PS(T1)) * tempFSeq '''' SEISMIC ON SOIL + WATER
                        MyW.EarthquakeAf(T1, MyN) = (PW(T1)) * tempFSeq '''' SEISMIC ON SOIL + WATER
                        MyW.EarthquakeAc(T1, MyN) += (PS(T1)) * tempFSeq '''' SEISMIC ON SOIL + WATER
                        MyW.EarthquakeAd(T1, MyN) += (PW(T1)) * tempFSeq '''' SEISMIC ON SOIL + WATER
                    Next T1
                Catch ex As Exception
                    T1 = T1
                End Try

            End If
        End Sub

        ''' <summary>
        ''' Returns, as Object, the stage surface angle at the wall face. The face is the left one
        ''' at RES.X when DR_Side is zero or negative, and the right one at RES.X + RES.W otherwise.
        ''' </summary>
        Public Shared Function Seismic_ReturnAverageKaAngle(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings,
                                                 ByRef MyW As WallAnalysis.WallSolver, ByVal DR_Side As Integer)
            Dim TL As Double = Max(Abs(ModMain.Y_Surface(MyW.ForceAg, ST) - (MyW.RES.Top - MyW.RES.L)), 0.1)
            Dim MaximumHeight As Double = MyW.RES.Top
            Dim MaximumDepth As Double = MyW.RES.L

            'faff: αυτό είναι το άνω οριζόντιο φορτίο που εφαρμόζεται στο τοίχωμα χωρίς συντελεστή ασφαλείας, αλλά με συντελεστες φορτίου
            Dim tempAOLoad As Double
            Dim ILAYER As Integer = MyW.RES.Nd
            If DR_Side <= 0 Then
                tempAOLoad = MyW.ActiveSpringsA(ILAYER).fr(MyN)
            Else
                tempAOLoad = MyW.PassiveSpringsA(ILAYER).fr(MyN)
            End If
            Dim TP As Double = tempAOLoad / 2
            Dim tempX As Double
            Dim R_Side As Boolean
            ' R_Side is True only for a DR_Side of zero or less; otherwise it keeps its default of
            ' False.
            If DR_Side <= 0 Then
                R_Side = True
                tempX = MyW.RES.X
            Else
                tempX = MyW.RES.X + MyW.RES.W
            End If

            Dim Kae As Object = ModMain.SurfaceAngle_AtX(MyN, ST, R_Side, tempX)
            Return (Kae)
        End Function


        ''' <summary>
        ''' Richards-Shi active coefficient under acceleration, with F in radians, cohesion C and
        ''' vertical stress GZ1. The result counts as valid only when the seismic angle Theta is
        ''' below F. When Theta and F are both zero the function returns 1. Otherwise it exits with
        ''' the default 0 and isVALID False, and any exception also returns 0.
        ''' </summary>
        Public Shared Function KAE_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double,
                                 ByRef GZ1 As Double, ByRef isVALID As Boolean) As Double
            isVALID = False
            Try
                ' Seismic inclination. For example, aX 0.2 with aY 0 gives 0.1974 rad, or 11.31
                ' degrees.
                Dim Theta As Double = Atan(aX / (1 - aY))
                If Theta < F Then
                    isVALID = True
                Else
                    If Theta = 0 And F = 0 Then
                        isVALID = True
                        Return (1)
                    Else
                        Exit Function
                    End If
                End If
                Dim tempA, tempGz As Double
                ' Vertical stress is reduced by the vertical acceleration; for example, aY 0.1
                ' with GZ1 50 gives 45.
                tempGz = (1 - aY) * GZ1
                ' Example with F 30 degrees, C 0, aX 0.2, aY 0: tan F squared is 0.3333 and tan
                ' Theta squared is 0.04, so the root is 0.5416 and tempA = 2/0.866 × 0.5416 =
                ' 1.2508. The first term is 1.25/0.75 = 1.6667, giving 0.4159. With aX 0 the same
                ' steps give 0.3333, the Rankine active value for 30 degrees.
                tempA = 2 / Cos(F) * Sqrt((Tan(F) + (C / tempGz)) ^ 2 - (Tan(Theta)) ^ 2)
                Return ((1 + (Sin(F) ^ 2)) / ((Cos(F)) ^ 2) + 2 * C * Tan(F) / tempGz -
                                                                            tempA)
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Seismic increment: the Kae expression minus the same expression at zero acceleration.
        ''' There is no check of Theta against F here. If tan Theta exceeds tan F + C/gz, the root
        ''' argument is negative and Sqrt returns NaN, which carries into the result. isVALID is
        ''' cleared and not set again.
        ''' </summary>
        Public Shared Function KEFF_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double,
                                   ByRef GZ1 As Double, ByRef isVALID As Boolean) As Double
            isVALID = False
            Try
                Dim Theta As Double = Atan(aX / (1 - aY))

                Dim tempA, tempGz, KAE, K0 As Double
                tempGz = (1 - aY) * GZ1
                tempA = 2 / Cos(F) * Sqrt((Tan(F) + (C / tempGz)) ^ 2 - (Tan(Theta)) ^ 2)
                KAE = (1 + (Sin(F) ^ 2)) / ((Cos(F)) ^ 2) + 2 * C * Tan(F) / tempGz - tempA

                ' K0 is the Kae expression with Theta zero and GZ1 unreduced, where the root
                ' reduces to tan F + C/GZ1. With the numbers above the result is 0.4159 − 0.3333 =
                ' 0.0826.
                K0 = (1 + (Sin(F) ^ 2)) / ((Cos(F)) ^ 2) + 2 * C * Tan(F) / GZ1 -
                (2 * (Tan(F) + C / GZ1) / Cos(F))

                Return (KAE - K0)
            Catch ex As Exception

            End Try
        End Function



        'version with echo and reference to MyI
        Public Shared Function KEFF_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double,
                                   ByRef GZ1 As Double, ByRef isVALID As Boolean, ByRef tempECHO As String,
                                  ByRef MySpaceS As String, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            '12/07/2016
            isVALID = False
            ' Same computation as the six-argument overload, with each intermediate value appended
            ' to tempECHO. Values are rounded for display only, and the return uses the unrounded
            ' terms.
            Try
                Dim Theta As Double = Atan(aX / (1 - aY))
                Dim tempA, tempGz, KAE, K0 As Double
                tempGz = (1 - aY) * GZ1
                tempA = 2 / Cos(F) * Sqrt((Tan(F) + (C / tempGz)) ^ 2 - (Tan(Theta)) ^ 2)
                KAE = (1 + (Sin(F) ^ 2)) / ((Cos(F)) ^ 2) + 2 * C * Tan(F) / tempGz - tempA
                ' Theta and friction are printed in degrees and cohesion in MyI.UnitS.
                tempECHO &= MySpaceS & "* Acceleration angle TH= " & Round(Theta * 180 / PI, 2) & " deg" & vbCrLf
                tempECHO &= MySpaceS & "*     friction    = " _
          & Round(F * 180 / PI, 2) & " deg, cohesion= " _
          & Round(C, 3) & " " & MyI.UnitS & vbCrLf
                tempECHO &= MySpaceS & "*     gz          = (1-aZ) x SV = (1 - " & Round(aY, 3) _
                & " x " & Round(GZ1, 3) & MyI.UnitS & ") = " & Round(tempGz, 3) & MyI.UnitS & vbCrLf
                tempECHO &= MySpaceS & "*     temp.factor = 2 x [tan(fr) + (c /gz)^2 - tan(TH)^2] /cos(fr) = " & Round(tempA, 3) & vbCrLf
                tempECHO &= MySpaceS & "*     Kae         = (1+sin(fr)^2)/Cos(fr))^2 + 2 x c x tan(fr)/gz - temp.factor = " & Round(KAE, 4) & " (equation 13, Richards Shi 1994) " & vbCrLf
                K0 = (1 + (Sin(F) ^ 2)) / ((Cos(F)) ^ 2) + 2 * C * Tan(F) / GZ1 -
                (2 * (Tan(F) + C / GZ1) / Cos(F))
                tempECHO &= MySpaceS & "*     Kzero.g     = (1+Sin(fr)^2)/(Cos(fr)) ^ 2 + 2 x c x tan(fr) / (SV) - 2 * (Tan(fr) + c / SV) / Cos(fr) = " & Round(K0, 3) & vbCrLf

                ' The printed Keffective is rounded to four decimals; the returned value is not.
                tempECHO &= MySpaceS & "*     Keffective  = Kae - Kzero.g = " & Round(KAE - K0, 4) & vbCrLf

                Return (KAE - K0)
            Catch ex As Exception

            End Try
        End Function

    End Class
End Module
