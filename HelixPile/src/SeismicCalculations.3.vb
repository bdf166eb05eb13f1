Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        Public Shared Sub Calculate_Seismic_Pres(ByRef ii As Integer, ByRef Case_Type As Integer,
                ByRef LSet As WallAnalysis.WallSolver, ByRef [Case] As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef Input As ProjectInfoHelper.ProjectInfo2, ByRef StrStr As BoringHelpers.Boring,
                ByRef bs As SoilCodeDefaults.SoilCodeSet, ByVal Use_Equivalent_Pressures As Boolean, ByRef errmssg As String, ByVal Use_Optimized_Kqy As Boolean,
                ByVal HasPWP As Boolean, ByRef ast As SummaryTableBuilder.DesignSection, ByRef wPi As Integer, ByRef HasCalcError As Boolean, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef BridgeStr As String, ByRef LogWrite As Boolean, ByRef ST As FormulaFormatting.FractionBuilder, ByRef WriteMSG As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)
            Dim HydroCoefB(), HydroCoefA() As Double, ky As Double, jj As Integer, Pae As Double, Pps As Double
            Dim kFlag As Double = BinaryResources.GetDouble(9), Counter As Integer
            Dim Use_PseudoDynamic As Boolean = True
            ' EQ_pa and EQ_pp are cleared first. They are filled again from the summed pressures
            ' only after the hydrodynamic step, and only when CALC_EQ_Hydrodynamic and the lines
            ' after it throw nothing.
            If Use_Optimized_Kqy Then
                [Case].EQ_pa = BinaryResources.GetDouble(8)
                [Case].EQ_pp = BinaryResources.GetDouble(8)
            End If
            Dim ibg As WallAnalysis.RetainingWall = ast.Walls(wPi).MyWall
            Dim wallSection As WallDesign.Wall = ast.GetWallSection(wPi, project)
            kFlag = [Case].EQ_kFlag


            ' Nothing seismic is computed, logged or added to the wall arrays unless the stage
            ' turns earthquake loading on.
            If [Case].EQ_Use Then
                Dim FTheta As Double
                ' Semirigid walls pick a pressure method from EQ_Method. Rigid walls always go to
                ' CALC_EQ_Wood.
                If Not [Case].EQ_WallIsRigid Then
                    If [Case].EQ_UseCodeAx Then
                        ' The code acceleration is written into the stage settings before the
                        ' message line, so the ax value reported below is the one from the code
                        ' lookup.
                        Call Seismic_BuildingCodeAx(LSet, [Case], Input.UnitSystem, [Case].EQ_CodeIndex)
                    End If
                    errmssg = errmssg & BridgeStr & "Semirigid Wall Analysis, Wall No. " & ii & ", Stage No. " & wPi & ", Seismic Horizontal Acceleration ax=" & Math.Round([Case].EQ_ax, 5) & TextDecoder.Decode("", 59663) & Math.Round([Case].EQ_ay, 5) & TextDecoder.Decode("", 59866)
                    If LogWrite Then
                        ST.Add_SimpleText(TextDecoder.Decode("", 60267))
                        ST.Add_SimpleText("Semirigid Wall Analysis " & [Case].Name & " | " & ibg.Name)
                        ST.Add_SimpleEqual(TextDecoder.Decode("", 61051), "a<SUB>x</SUB>", CStr(Math.Round([Case].EQ_ax, 5)), TextDecoder.Decode("", 61595))
                        ST.Add_SimpleEqual(TextDecoder.Decode("", 61051), "a<SUB>y</SUB>", CStr(Math.Round([Case].EQ_ay, 5)), TextDecoder.Decode("", 62629))
                    End If
                    ' Equivalent pressures replace the whole column ii of EarthquakeAc and
                    ' EarthquakeAd with one resource value, and no method below is run. The
                    ' hydrodynamic terms are still added onto these arrays later.
                    If Use_Equivalent_Pressures Then
                        For jj = 0 To LSet.EarthquakeAc.GetUpperBound(0)
                            LSet.EarthquakeAc(jj, ii) = BinaryResources.GetDouble(8)
                            LSet.EarthquakeAd(jj, ii) = BinaryResources.GetDouble(8)
                        Next
                    Else
                        ' EQ_Method 4 and any value not listed here leave the earth-pressure
                        ' arrays as they are.
                        Select Case [Case].EQ_Method
                            Case 4
                            Case 5
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on User Provided Kqx,Kqy Ratios."
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on User Provided Kqx,Kqy Ratios.")
                                ' The Mononobe path runs only when the auto-search returns False.
                                ' A True result means that routine already handled the force.
                                If Not CALC_EQ_FX_FromAutoSearch(ii, Case_Type, LSet, [Case], errmssg, BridgeStr, Input, LogWrite, ST) Then
                                    Dim HasSurfaceAlpha As Boolean
                                    ' Case_Type of zero or less passes True, the same split that
                                    ' the average-angle routine uses to choose the active springs
                                    ' and the left surface.
                                    If Case_Type <= 0 Then
                                        HasSurfaceAlpha = SoilSpringSetup.SingleStageSurfaceAlpha(ky, [Case], True)
                                    Else
                                        HasSurfaceAlpha = SoilSpringSetup.SingleStageSurfaceAlpha(ky, [Case], False)
                                    End If
                                    If LogWrite Then
                                        Select Case [Case].EQ_kFlag
                                            Case -1
                                                ST.Add_SimpleText("Case WITH NO soil - rigid body interaction with the wall.")
                                            Case 0
                                                ST.Add_SimpleText("Semirigid wall analysis Case WITH rigid body interaction.")
                                            Case 1
                                                ST.Add_SimpleText("Semirigid wall analysis Case WITH SSI interaction.")
                                        End Select
                                    End If
                                    ' The surface angle ky comes from SingleStageSurfaceAlpha when
                                    ' it reports success. Otherwise the average angle near the
                                    ' wall is used, converted from the returned Object with CDbl.
                                    If Not HasSurfaceAlpha Then
                                        ky = CDbl(Seismic_ReturnAverageKaAngle(ii, [Case], LSet, Case_Type, ibg, project))
                                        ' The logged value is ky scaled by two resource values and
                                        ' labelled in degrees; ky itself is passed on unscaled.
                                        If LogWrite Then ST.Add_SimpleEqual(TextDecoder.Decode("", 58452) & GeometryHelpers.ConfigTextSeven, "δ<SUB>EQ,R</SUB>", CStr(Math.Round(ky * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3)), "°")
                                    End If
                                    ' MononobeFormulation values other than 0 and 1 run neither
                                    ' routine.
                                    Select Case [Case].MononobeFormulation
                                        Case 0
                                            Call CALC_EQ_R_MononobeEC8(ii, Case_Type, LSet, [Case], flowSettings, Input, [Case].EQ_kFlag, ky, errmssg, BridgeStr, LogWrite, ST, project.Sleeves)
                                        Case 1
                                            Call CALC_EQ_R_MononobeKraemer(ii, Case_Type, LSet, [Case], flowSettings, Input, [Case].EQ_kFlag, ky, errmssg, BridgeStr, LogWrite, ST, ibg, project.Sleeves)
                                    End Select
                                End If
                            Case 6
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on User Provided Kqy."
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on User Provided Force.")
                                Call CALC_EQ_USER(ii, Case_Type, LSet, [Case], LogWrite, ST, Input)
                            Case 7
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on User Defined Pressure Distribution."
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on User Defined Pressure Distribution.")
                                Call Calc_EQ_Custom(ii, Case_Type, LSet, [Case])
                            Case 8
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force using Fixed Kqx,Kqy ratios.")
                                Dim Result As Boolean
                                ' This is the same surface-angle lookup as in method 5, but here
                                ' the Machairas-Iskander routine always runs afterwards.
                                If Case_Type <= 0 Then
                                    Result = SoilSpringSetup.SingleStageSurfaceAlpha(ky, [Case], True)
                                Else
                                    Result = SoilSpringSetup.SingleStageSurfaceAlpha(ky, [Case], False)
                                End If
                                If Not Result Then
                                    ky = CDbl(Seismic_ReturnAverageKaAngle(ii, [Case], LSet, Case_Type, ibg, project))
                                    If LogWrite Then ST.Add_SimpleEqual(TextDecoder.Decode("", 58452) & GeometryHelpers.ConfigTextSeven, "δ<SUB>EQ,R</SUB>", CStr(Math.Round(ky * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3)), "°")
                                End If
                                ' The arguments map by position: Case_Type becomes the retaining
                                ' side, errmssg receives the sample-calculation echo with
                                ' BridgeStr as its line prefix, ky becomes the surface angle,
                                ' LogWrite switches the formula recording into ST.
                                Call SeismicCalculations.EquilibriumSolver.CALC_EQ_R_Machairas_Iskander(ii, Case_Type, LSet, [Case], flowSettings, Input, errmssg, BridgeStr, ky, LogWrite, ST)
                            Case 0
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on Wood's Theorem."
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on Wood's Theorem.")
                                Call Seismic_SEMIRIGID(ii, Case_Type, LSet, [Case], flowSettings, Input, errmssg, BridgeStr, LogWrite, ST)
                                ' After the Wood's theorem estimate, kFlag is set to the value
                                ' tested by the second branch of the message Select below.
                                kFlag = BinaryResources.GetDouble(8)
                            Case 1
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on Steadman's Theorem."
                                errmssg = errmssg & BridgeStr & "Op.Cit., Design Seismic Force Distribution From Wall-Anchored Scaffolding System | Paul A. Steadman, P.E. | 2010 |" & " PASC"
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on Steadman's Theorem.")
                                ' This call gets no LogWrite or ST, so nothing from it reaches the
                                ' formula log.
                                Call CALC_EQ_R_SHI(ii, Case_Type, LSet, [Case], flowSettings, Input, errmssg, BridgeStr)
                            Case 3
                                errmssg = errmssg & BridgeStr & "Estimating Magnitude of Earthquake Force based on User Provided Kqy."
                                If LogWrite Then ST.Add_SimpleText("Estimating Magnitude of Earthquake Force based on User Provided Kqy.")
                                Call CALC_EQ_USER(ii, Case_Type, LSet, [Case], LogWrite, ST, Input)
                        End Select
                    End If
                Else
                    errmssg = errmssg & BridgeStr & "Rigid Wall Analysis."
                    If LogWrite Then ST.Add_SimpleText("Rigid Wall Analysis.")
                    ' Use_PseudoDynamic is fixed to True at the top of the method, so the
                    ' rigid-wall path always receives True.
                    Call CALC_EQ_Wood(ii, Case_Type, LSet, [Case], flowSettings, Input, StrStr, bs, Use_PseudoDynamic, errmssg, ast, HasCalcError, BridgeStr, LogWrite, ST, ibg, project)
                End If

                If LogWrite Then ST.Add_SimpleText(TextDecoder.Decode("", 60267))
                ' Only the message text depends on kFlag here; kFlag is also passed unchanged into
                ' the hydrodynamic calculation.
                Select Case kFlag
                    Case BinaryResources.GetDouble(3)
                        errmssg = errmssg & BridgeStr & "Seismic analysis not performed following the Coulomb type approach."
                        If LogWrite Then ST.Add_SimpleText(TextDecoder.Decode("", 62814))
                    Case BinaryResources.GetDouble(8)
                        errmssg = errmssg & BridgeStr & "Seismic analysis not performed due to soil yeild."
                        If LogWrite Then ST.Add_SimpleText(TextDecoder.Decode("", 63051))
                    Case BinaryResources.GetDouble(9)
                        errmssg = errmssg & BridgeStr & "Seismic analysis not performed due to wall yeild."
                        If LogWrite Then ST.Add_SimpleText(TextDecoder.Decode("", 58032))
                End Select

                ' HydroCoefA and HydroCoefB are declared without a size. The block below reads
                ' them after this call, and if either is still Nothing, GetUpperBound or the
                ' indexing throws and the Catch skips every remaining step in the Try.
                Call CALC_EQ_Hydrodynamic(ii, kFlag, Case_Type, LSet, [Case], flowSettings, Input, StrStr, bs, HydroCoefA, HydroCoefB, [Case].EQ_HydroDynamic_UsePressures, errmssg, soilLayers, ast, HasCalcError, LogWrite, ST, ibg, project)

                FTheta = BinaryResources.GetDouble(9)
                Try
                    ' FTheta keeps the resource default unless the first case of the soil code set
                    ' supplies F_EQ. Every hydrodynamic and summed term below is multiplied by it.
                    FTheta = bs.Cases(0).F_EQ
                    Counter = HydroCoefA.GetUpperBound(0)
                    ' The last HydroCoefB entry is overwritten before any sum or array update uses
                    ' it.
                    HydroCoefB(Counter) = BinaryResources.GetDouble(8)
                    If FTheta <> BinaryResources.GetDouble(9) Then
                        errmssg = errmssg & BridgeStr & "Ψ-EQ = " & FTheta & TextDecoder.Decode("", 61027)
                        If LogWrite Then ST.Add_SimpleEqual(TextDecoder.Decode("", 58334), TextDecoder.Decode("", 58741), CStr(Math.Round(FTheta, 3)), TextDecoder.Decode("", 60267))
                    End If

                    ' The log file receives errmssg as built so far, including the method and Ψ-EQ
                    ' lines.
                    If WriteMSG IsNot Nothing Then WriteMSG.WriteMSG(errmssg)

                    ' The sums run before the hydrodynamic terms are added to EarthquakeAc and
                    ' EarthquakeAd. Pae therefore holds only the earth-pressure part, while Pps
                    ' holds only the hydrodynamic part.
                    If Use_Optimized_Kqy Then
                        ' Each element pairs the B value at its upper node with the A value at its
                        ' lower node and multiplies by the element height. Example: upper 3, lower
                        ' 5, height 2 and FTheta 1 give 8 × 2 times the GetDouble(17) factor.
                        For jj = 0 To Counter - 1
                            Pps += (Math.Abs(HydroCoefB(jj) + HydroCoefA(jj + 1)) * FTheta * BinaryResources.GetDouble(17) * (LSet.RES.EL(jj) - LSet.RES.EL(jj + 1)))
                            Pae += (Math.Abs(LSet.EarthquakeAd(jj, ii) + LSet.EarthquakeAc(jj + 1, ii)) * FTheta * BinaryResources.GetDouble(17) * (LSet.RES.EL(jj) - LSet.RES.EL(jj + 1)))
                        Next
                        [Case].EQ_pa = Pae
                        [Case].EQ_pp = Pps
                        If LogWrite Then
                            ST.Add_SimpleEqual(TextDecoder.Decode("", 61430), "Pae", CStr(Math.Round(Pae, Input.Style)), Input.Grade & TextDecoder.Decode("", 63030))
                            ST.Add_SimpleEqual(TextDecoder.Decode("", 61430), "Pps", CStr(Math.Round(Pps, Input.Style)), Input.Grade & TextDecoder.Decode("", 62001))
                        End If
                    End If


                    ' EarthquakeAe and EarthquakeAf receive only the scaled hydrodynamic
                    ' coefficients. EarthquakeAc and EarthquakeAd accumulate them on top of the
                    ' earth pressures already stored for stage column ii.
                    For jj = 0 To Counter
                        LSet.EarthquakeAe(jj, ii) = HydroCoefA(jj) * FTheta
                        LSet.EarthquakeAf(jj, ii) = HydroCoefB(jj) * FTheta
                        LSet.EarthquakeAc(jj, ii) = LSet.EarthquakeAc(jj, ii) + HydroCoefA(jj) * FTheta
                        LSet.EarthquakeAd(jj, ii) = LSet.EarthquakeAd(jj, ii) + HydroCoefB(jj) * FTheta
                    Next

                Catch ex As Exception
                    jj = jj
                End Try

                ' Wall inertia is added first. Then each anchor active in stage ii and tied to
                ' wall wPi adds its own inertia. An exception from any anchor stops the loop for
                ' the anchors after it.
                If [Case].EQ_UseWallInertia Then
                    Call Seismic_AddWallInertiaEffects(ii, [Case].EQ_ax, Case_Type, LSet, Input, [Case], errmssg, HasPWP, LogWrite, ST, wallSection, ibg, project)
                    Try
                        For jj = 0 To ast.Anchors.Count - 1
                            If ast.Anchors(jj).IsActive(ii) And ast.Anchors(jj).WallIndex = wPi Then Call Seismic_AddWallElementInertiaEffects(ast.Anchors(jj), ii, [Case].EQ_ax, Case_Type, LSet, Input, [Case], errmssg, HasPWP, wPi, project.Walls, LogWrite, ST, project)

                        Next
                    Catch ex As Exception
                    End Try
                End If

            End If

        End Sub
    End Class
End Module
