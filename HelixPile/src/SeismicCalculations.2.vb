Imports System.Math

Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ' Half the sum of the pressures at a layer's two ends: the trapezoid rule of the seismic thrust (as MOD_Seismic sums it)
        Private Const EQ_Wall_density As Double = 0.5
#Region "CALCULATE SEISMIC PRESSURES ON WALL GRID OF BASE/COMBINE"
        ''' <summary>
        ''' Builds seismic pressures for one stage column of the wall grid. It picks a method from
        ''' the rigid flag and EQ_Method, and that routine fills the grid. It then runs the
        ''' hydrodynamic step, scales the D1 and A4 profiles by the code factor and adds them into
        ''' the grid. When combining, it also sums the thrust over the layers. The narrative goes to
        ''' s_MSG and, when b_CollectDeltas is set, to the formula builder e.
        ''' </summary>
        Public Shared Sub Calculate_Seismic_PresBase(ByRef i_Input1 As Integer, ByRef i_Input2 As Integer, ByRef c As WallAnalysis.WallSolver, ByRef stageSettings As StageListHelpers.StageSettings, ByRef f As FlowBoundaryHelpers.FlowSettings, ByRef ic As ProjectInfoHelper.ProjectInfo2, ByRef hb As BoringHelpers.Boring, ByRef h As SoilCodeDefaults.SoilCodeSet, ByVal CalculateSeismicPressure As Boolean, ByRef s_MSG As String, ByVal i_BaseCombine_flg As Boolean, ByRef j As SummaryTableBuilder.DesignSection, ByRef b_ShowCalcHandlers As Boolean, ByRef ThisLayerSeismic As List(Of EarthPressure.SoilLayer2), ByRef s_MSG_AddSpace As String, ByRef b_CollectDeltas As Boolean, ByRef e As FormulaFormatting.FractionBuilder, ByRef Kwritter As FileUtilities.LogFile, ByRef d As CountryLookup.ProjectModel)
            'Calculate Earthquake loads
            Dim d_Factor As Double, D1() As Double, A4() As Double, l_layers As Integer
            ' Only the total stiffness and POS paths give this angle a value.
            Dim d_KaPr As Double
            Dim kk As Integer
            Dim d_Pe As Double
            Dim eqKFlag As Double = 9
            ' Always True; it is passed on to the KO-FILL routine.
            Dim SeismicStepSoilHeight As Boolean = (0 <> 1)
            Dim ff As Double

            ' Both totals are cleared before EQ_Use is checked, so a combine call with seismic
            ' switched off leaves them at zero.
            If i_BaseCombine_flg = True Then    'Combine Base 
                stageSettings.Res_EQ_Pe = 0.0
                stageSettings.EQ_Pe = 0.0
            End If

            eqKFlag = stageSettings.EQ_kFlag

            ' With EQ_Use False nothing below runs and the grid is left unchanged.
            If stageSettings.EQ_Use = True Then
                ' A rigid wall skips the method choice and goes straight to the KO-FILL routine
                ' below.
                If stageSettings.EQ_WallIsRigid = False Then
                    'Wall Is Not Rigid,Yielding Wall
                    If stageSettings.EQ_UseCodeAx = True Then
                        Seismic_BuildingCodeAx(c, stageSettings, ic.UnitSystem, stageSettings.EQ_CodeIndex)
                    End If
                    s_MSG = s_MSG & s_MSG_AddSpace & "STAGE-" & i_Input1 & ",GRIDPOINT=" & c.RES.x & ":" & "Α1=ax*α=" & Math.Round(stageSettings.EQ_ax, 5) & ",Α2=az*α=" & Math.Round(stageSettings.EQ_az, 5) & ""
                    If b_CollectDeltas = True Then
                        e.Add_SimpleText("YIELDING WALL-AxADJUSTED")
                        e.Add_SimpleText("STAGE-" & stageSettings.Name & ",GRIDPOINT=" & c.RES.x)
                        e.Add_SimpleEqual("Α1", "=ax*α", Math.Round(stageSettings.EQ_ax, 5), "")
                        e.Add_SimpleEqual("Α2", "=az*α", Math.Round(stageSettings.EQ_az, 5), "")
                    End If
                    ' When this flag is True, the Ac and Ad columns for this stage are zeroed over
                    ' every row and no method routine runs, so the hydrodynamic terms are later
                    ' added onto zeros.
                    If CalculateSeismicPressure = True Then
                        For kk = 0 To c.EarthquakeAc.GetUpperBound(0)
                            c.EarthquakeAc(kk, i_Input1) = 0.0
                            c.EarthquakeAd(kk, i_Input1) = 0.0
                        Next
                        GoTo 52
                    End If
                    Select Case stageSettings.EQ_Method
                        ' There is no jump here, so method 4 leaves the Select and the End If and
                        ' falls into the KO-FILL code, the same path a rigid wall takes.
                        Case 4
                            'KO-FILL
                        Case 5
                            'TOTAL STIFFNESS
                            GoTo 100
                        Case 6
                            'USER
                            GoTo 300
                        Case 7
                            'CUSTOM
                            GoTo 500
                        Case 8
                            'POS
                            GoTo 200
                        Case 0 'SEMI RIGID 
                            s_MSG = s_MSG & s_MSG_AddSpace & "SEMIRIGID ASSUMPTION"
                            If b_CollectDeltas = True Then
                                e.Add_SimpleText("SEMIRIGID ASSUMPTION")
                            End If
                            Seismic_SEMIRIGID(i_Input1, i_Input2, c, stageSettings, f, ic, s_MSG, s_MSG_AddSpace, b_CollectDeltas, e)
                            ' Setting 0 here selects the dynamic-only message below and is the
                            ' flag value passed to CALC_EQ_Hydrodynamic.
                            eqKFlag = 0
                            GoTo 52
                        Case 1 'OKABE
                            s_MSG = s_MSG & s_MSG_AddSpace & "OKABE METHOD"
                            s_MSG = s_MSG & s_MSG_AddSpace & "REFERENCE: K.AKI(1988)"
                            If b_CollectDeltas = True Then
                                e.Add_SimpleText("OKABE METHOD")
                            End If
                            CALC_EQ_R_SHI(i_Input1, i_Input2, c, stageSettings, f, ic, s_MSG, s_MSG_AddSpace)
                            GoTo 52
                        Case 3 'USER PRESSURES
                            s_MSG = s_MSG & s_MSG_AddSpace & "USER PRESSURES"
                            If b_CollectDeltas = True Then e.Add_SimpleText("USER PRESSURES")
                            CALC_EQ_USER(i_Input1, i_Input2, c, stageSettings, b_CollectDeltas, e, ic)
                            GoTo 52
                        ' Unknown method codes run no pressure routine but still reach the
                        ' hydrodynamic step.
                        Case Else
                            GoTo 52
                    End Select
                End If

                'Wall IS RIGID USE KO-FILL METHOD
                s_MSG = s_MSG & s_MSG_AddSpace & "KO-FILL METHOD"
                If b_CollectDeltas = True Then
                    e.Add_SimpleText("KO-FILL METHOD")
                End If
                CALC_EQ_Wood(i_Input1, i_Input2, c, stageSettings, f, ic, hb, h, SeismicStepSoilHeight, s_MSG, j, b_ShowCalcHandlers, s_MSG_AddSpace, b_CollectDeltas, e, d)
                GoTo 52

100:            'YIELDING WALL ,TOTAL STIFFNESS METHODS
                s_MSG = s_MSG & s_MSG_AddSpace & "YIELDING WALL-TOTAL STIFFNES METHODS"
                If b_CollectDeltas = True Then
                    e.Add_SimpleText("YIELDING WALL-TOTAL STIFFNES METHODS")
                End If
                Dim b_KaFound As Boolean
                ' A stage index of zero or below passes True to the surface angle lookup; any
                ' later stage passes False.
                If i_Input2 <= 0 Then
                    b_KaFound = SoilSpringSetup.SingleStageSurfaceAlpha(d_KaPr, stageSettings, True)
                Else
                    b_KaFound = SoilSpringSetup.SingleStageSurfaceAlpha(d_KaPr, stageSettings, False)
                End If

                If b_CollectDeltas = True Then
                    Select Case stageSettings.EQ_kFlag
                        Case -1
                            e.Add_SimpleText("SLOPING BACKFILL")
                        Case 0
                            e.Add_SimpleText("SINGLE LEVEL BACKFILL")
                        Case 1
                            e.Add_SimpleText("DOUBLE LEVEL BACKFILL")
                    End Select
                End If

                ' When the lookup reports no angle, the average angle along the wall is used
                ' instead.
                If b_KaFound = False Then
                    d_KaPr = CDbl(Seismic_ReturnAverageKaAngle(i_Input1, stageSettings, c, i_Input2))
                    If b_CollectDeltas = True Then
                        ' ChrW(61) is the equals sign. The shown value is d_KaPr times 9 rounded
                        ' to three places, so 0.5 shows as 4.5.
                        e.Add_SimpleEqual("α0" & GeometryHelpers.ConfigTextSeven, ChrW(61), Math.Round(d_KaPr * 90 / 10, 3), "")
                    End If
                End If

                ' A formulation other than 0 or 1 runs neither Mononobe routine, but control still
                ' goes on to the merge point.
                Select Case stageSettings.MononobeFormulation
                    Case 0
                        'MONONOBE E.C.8
                        CALC_EQ_R_MononobeEC8(i_Input1, i_Input2, c, stageSettings, f, ic, stageSettings.EQ_kFlag, d_KaPr, s_MSG, s_MSG_AddSpace, b_CollectDeltas, e, d.Sleeves)
                    Case 1
                        'MONONOBE KRAEMER
                        CALC_EQ_R_MononobeKraemer(i_Input1, i_Input2, c, stageSettings, f, ic, stageSettings.EQ_kFlag, d_KaPr, s_MSG, s_MSG_AddSpace, b_CollectDeltas, e, d.Sleeves)
                End Select
                GoTo 52
300:            'USER PRESSURES
                s_MSG = s_MSG & s_MSG_AddSpace & "USER PRESSURES"
                If b_CollectDeltas = True Then e.Add_SimpleText("USER PRESSURES")
                CALC_EQ_USER(i_Input1, i_Input2, c, stageSettings, b_CollectDeltas, e, ic)
                GoTo 52
500:            'CUSTOM PRESSURE CONSTANT
                s_MSG = s_MSG & s_MSG_AddSpace & "CUSTOM PRESSURE"
                If b_CollectDeltas = True Then e.Add_SimpleText("CUSTOM PRESSURE")
                Calc_EQ_Custom(i_Input1, i_Input2, c, stageSettings)
                GoTo 52
200:            'POS
                ' This path writes its method name only to e, not to s_MSG.
                If b_CollectDeltas = True Then
                    e.Add_SimpleText("ROUSSO'S CONSOLIDATED METHOD-'POS'")
                End If
                Dim b_KaFoundPOS As Boolean
                If i_Input2 <= 0 Then
                    b_KaFoundPOS = SoilSpringSetup.SingleStageSurfaceAlpha(d_KaPr, stageSettings, True)
                Else
                    b_KaFoundPOS = SoilSpringSetup.SingleStageSurfaceAlpha(d_KaPr, stageSettings, False)
                End If
                If b_KaFoundPOS = False Then
                    d_KaPr = CDbl(Seismic_ReturnAverageKaAngle(i_Input1, stageSettings, c, i_Input2))
                    If b_CollectDeltas = True Then
                        e.Add_SimpleEqual("α0" & GeometryHelpers.ConfigTextSeven, ChrW(61), Math.Round(d_KaPr * 90 / 10, 3), "")
                    End If
                End If

                SeismicCalculations.EquilibriumSolver.CALC_EQ_R_Machairas_Iskander(i_Input1, i_Input2, c, stageSettings, f, ic, s_MSG, s_MSG_AddSpace, d_KaPr, b_CollectDeltas, e)
52:
                ' Every method path meets here, and a blank line separates the method output in e.
                If b_CollectDeltas = True Then e.Add_SimpleText("")

                ' Flag values other than 3, 0 and 9 add no message but are still passed to the
                ' hydrodynamic step.
                Select Case eqKFlag
                    Case 3
                        'PICK DATA FROM LAST CALCULATION
                        s_MSG = s_MSG & s_MSG_AddSpace & "STATIC PRESSURES ARE USED"
                        If b_CollectDeltas = True Then e.Add_SimpleText("STATIC PRESSURES ARE USED")
                    Case 0
                        s_MSG = s_MSG & s_MSG_AddSpace & "ONLY DYNAMIC PRESSURES ARE USED"
                        If b_CollectDeltas = True Then
                            e.Add_SimpleText("ONLY DYNAMIC PRESSURES ARE USED")
                        End If
                    Case 9
                        s_MSG = s_MSG & s_MSG_AddSpace & "DYNAMIC +STATIC PRESSURES ARE USED"
                        If b_CollectDeltas = True Then
                            e.Add_SimpleText("DYNAMIC +STATIC PRESSURES ARE USED")
                        End If
                End Select
                ' D1 and A4 are not assigned in this method. The code below reads them after this
                ' call, so they must come back as arrays, with A4 at least as long as D1.
                CALC_EQ_Hydrodynamic(i_Input1, eqKFlag, i_Input2, c, stageSettings, f, ic, hb, h, D1, A4, stageSettings.EQ_HydroDynamic_UsePressures, s_MSG, ThisLayerSeismic, j, b_ShowCalcHandlers, b_CollectDeltas, e, d)

                ' Defaults to 9 if the read below fails. Any exception, such as an empty Cases
                ' list or a Nothing array, jumps to the empty Catch and skips everything after it,
                ' including the totals and the grid update.
                d_Factor = 9.0
                Try
                    d_Factor = h.Cases(0).F_EQ
                    l_layers = D1.GetUpperBound(0)
                    ' The bottom entry of A4 is zeroed, using D1's upper bound as the last index.
                    A4(l_layers) = 0.0
                    ' Only a factor that differs from 9 is reported.
                    If d_Factor <> 9 Then
                        s_MSG = s_MSG & s_MSG_AddSpace & "STANDARD EC8 FACTOR' " & d_Factor & "'IS USED"
                        If b_CollectDeltas = True Then e.Add_SimpleEqual("STANDARD EC8 FACTOR", ChrW(61), Math.Round(d_Factor, 3), "")
                    End If

                    ' The log gets s_MSG once all method and factor messages are in, and only when
                    ' a log file was given.
                    If Kwritter IsNot Nothing Then
                        Kwritter.WriteMSG(s_MSG)
                    End If
                    If i_BaseCombine_flg = True Then
                        For kk = 0 To l_layers - 1
                            d_Pe = d_Pe + ((Math.Abs(A4(kk) + D1(kk + 1)) * d_Factor * EQ_Wall_density * (c.RES.EL(kk) - c.RES.EL(kk + 1))))
                            'THRUST DIAGRAM
                            ff = ff + ((Math.Abs(c.EarthquakeAd(kk, i_Input1) + c.EarthquakeAc(kk + 1, i_Input1)) * d_Factor * EQ_Wall_density * (c.RES.EL(kk) - c.RES.EL(kk + 1))))
                        Next
                        ' Res_EQ_Pe holds the thrust from the grid pressures and EQ_Pe the thrust
                        ' from the D1 and A4 profiles; both are set only on combine calls.
                        stageSettings.Res_EQ_Pe = ff
                        stageSettings.EQ_Pe = d_Pe
                        If b_CollectDeltas = True Then
                            ' ic.Style is the number of rounding digits and ic.Grade the unit
                            ' text.
                            e.Add_SimpleEqual("D1", ChrW(61), Math.Round(ff, ic.Style), ic.Grade & "")
                            e.Add_SimpleEqual("D2", ChrW(61), Math.Round(d_Pe, ic.Style), ic.Grade & "")
                        End If
                    End If
                    ' Ae and Af are replaced by the scaled profiles, while Ac and Ad are added to,
                    ' so they end as the method result plus the scaled D1 and A4 terms.
                    For kk = 0 To l_layers
                        c.EarthquakeAe(kk, i_Input1) = D1(kk) * d_Factor
                        c.EarthquakeAf(kk, i_Input1) = A4(kk) * d_Factor
                        c.EarthquakeAc(kk, i_Input1) = c.EarthquakeAc(kk, i_Input1) + D1(kk) * d_Factor
                        c.EarthquakeAd(kk, i_Input1) = c.EarthquakeAd(kk, i_Input1) + A4(kk) * d_Factor
                    Next
                Catch ex As Exception
                End Try
            End If

        End Sub
#End Region
    End Class
End Module
