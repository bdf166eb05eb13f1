Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner
        ''' <summary>
        ''' At most one of the K1-6 and K1-7 strengths is computed. Both objects are returned, and
        ''' an equation that was not evaluated is marked with -1.
        ''' </summary>
        Public Function LRFDEquationK1_6_7(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef results As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            Dim rPHI As Double = BinaryResources.GetDouble(3068) ' Strength Reduction Factor
            'Equation K1-6; Compression
            Dim k1_6 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(18))
            Dim k1_7 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(19))
            Dim Pr As Double, Pbf As Double
            ' Pbf is the larger signed force, not a magnitude. If both forces are below the
            ' threshold constant, neither equation is checked.
            Pbf = Math.Max(compressionForce, tensionForce)
            If Pbf < BinaryResources.GetDouble(8) Then
                k1_6.StiffenersRequired = -1
                k1_7.StiffenersRequired = -1
            Else
                Dim c1 As Double
                ' c1 divides T/tw by a scaled connection.Tension over bf. A zero Tension makes
                ' that denominator zero and c1 infinite, so c1 fails the "at most" limit in the
                ' test below.
                c1 = connection.Beam.T / connection.Beam.tw / ((connection.Tension * BinaryResources.GetDouble(95)) / connection.Beam.bf)
                ' The first branch needs IsSymmetric and c1 above one limit; the second needs
                ' IsSymmetric and c1 below another limit. Any other combination marks both
                ' equations not applicable.
                If connection.IsSymmetric And If(Not c1 <= BinaryResources.GetDouble(890), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Pr grows with a power of tw, with tf and with a power of the c1 ratio, and
                    ' falls with a power of T. The constant added inside the bracket is the
                    ' difference from the K1-7 form below.
                    Pr = rPHI * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * connection.Beam.tf / connection.Beam.T ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * (connection.Beam.T / connection.Beam.tw / (connection.Tension * BinaryResources.GetDouble(95) / connection.Beam.bf)) ^ BinaryResources.GetDouble(43))
                    k1_6.ResistanceProvided = Pr
                    ' Only a shortfall changes StiffenersRequired and records the force gap Pbf -
                    ' Pr. Otherwise the field keeps the value given by the StiffenerEquation
                    ' constructor.
                    If Pr < Pbf Then
                        k1_6.StiffenersRequired = BinaryResources.GetInt(0)
                        k1_6.StiffenerForceReqC = Pbf - Pr
                    End If
                    k1_7.StiffenersRequired = -1
                ElseIf If(connection.IsSymmetric, 1, 0) = BinaryResources.GetInt(1) And c1 < BinaryResources.GetDouble(475) Then
                    Pr = rPHI * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * connection.Beam.tf / connection.Beam.T ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(22) * (connection.Beam.T / connection.Beam.tw / (connection.Tension * BinaryResources.GetDouble(95) / connection.Beam.bf)) ^ BinaryResources.GetDouble(43))
                    k1_7.ResistanceProvided = Pr

                    If Pr < Pbf Then
                        k1_7.StiffenersRequired = BinaryResources.GetInt(0)
                        k1_7.StiffenerForceReqC = Pbf - Pr
                    End If
                    k1_6.StiffenersRequired = -1
                Else
                    k1_6.StiffenersRequired = -1
                    k1_7.StiffenersRequired = -1

                End If
            End If
            ' The order is fixed, K1-6 then K1-7, and callers AddRange it into results.STIFFEQ in
            ' that order.
            Return New List(Of SteelConnection.StiffenerEquation)({k1_6, k1_7})
        End Function
        Public Function LRFDEquationK1_8(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double) As SteelConnection.StiffenerEquation
            Dim rPhi As Double = BinaryResources.GetDouble(247) 'Strength Reduction Factor
            Dim Pr As Double
            Dim Pbf = Math.Max(compressionForce, tensionForce)
            Dim k1_8 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(20))

            ' This test uses <=, where K1-6 and K1-7 use <. A Pbf exactly at the threshold is
            ' skipped here but evaluated there.
            If Pbf <= BinaryResources.GetDouble(8) Then
                k1_8.StiffenersRequired = -1
            Else
                ' Pr scales with a power of tw and a power of Fy, and inversely with T.
                Pr = rPhi * BinaryResources.GetDouble(3066) * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * (connection.Beam.Fy ^ BinaryResources.GetDouble(17)) / connection.Beam.T
                k1_8.ResistanceProvided = Pr
                ' The "not required" code is stored first and replaced only when Pbf exceeds Pr,
                ' so equality counts as passing.
                k1_8.StiffenersRequired = BinaryResources.GetInt(1)
                If Pbf > Pr Then
                    k1_8.StiffenersRequired = BinaryResources.GetInt(0)
                    k1_8.StiffenerForceReqC = Pbf - Pr
                End If
            End If
            Return k1_8
        End Function
        Public Function LRFDEquationK1_9(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad) As SteelConnection.StiffenerEquation
            Dim rPhi As Double = BinaryResources.GetDouble(247) 'Strength Reduction Factor
            Dim Pr As Double
            'Axial Yielding Around Webs
            Dim tsCalc As String
            Dim Py As Double
            ' The axial load is the magnitude of connection.Compression, not the compressionForce
            ' argument. The axial reductions below therefore do not depend on the forces passed
            ' in.
            Dim AxialLoad As Double = Math.Abs(connection.Compression)
            Dim Pyf As Double
            'Calculate Yielding of Compression Flange
            Dim k1_9 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(21))

            ' Ag is the gross I-section area: both flanges plus the web between them. A zero or
            ' negative value is replaced by a constant, so Pyf, which divides AxialLoad below, is
            ' built from a positive area.
            Dim Ag = BinaryResources.GetDouble(11) * connection.Beam.bf * connection.Beam.tf + ((connection.Beam.D - BinaryResources.GetDouble(11) * connection.Beam.tf) * connection.Beam.tw)
            If Ag <= BinaryResources.GetDouble(8) Then Ag = BinaryResources.GetDouble(480)
            Pyf = connection.Beam.Fy * Ag
            Dim Lc As Double
            Dim ttemp = connection.Beam.tf
            ' Any exception inside this block is caught. Pr then takes the threshold constant and
            ' tsCalc a message saying the web could not be checked.
            Try
                ' Up to three blocks can set Lc. When more than one passes, each later block
                ' overwrites the earlier one, and only the third adds the plate thickness. If none
                ' passes, Lc stays zero.
                If If(connection.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And If(connection.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(connection.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case connection.SectionIndex
                        Case BinaryResources.GetInt(0)
                            ' The angle is multiplied by a Boolean, which Visual Basic converts to
                            ' -1 for True and 0 for False. The cosine is therefore taken of the
                            ' scaled PlateGap or of zero, which gives Lc equal to the secondary
                            ' beam depth; Cos is even, so the sign does not matter.
                            Lc = connection.SecondaryBeam.D / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                        Case BinaryResources.GetInt(3)
                            Lc = BinaryResources.GetDouble(431) * connection.SecondaryBeam.bf / Math.Cos(connection.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            ' The flange-based length is replaced by a web-thickness length when
                            ' the secondary beam's clear web depth, divided by the same cosine,
                            ' exceeds the primary beam flange width.
                            If (connection.SecondaryBeam.D - connection.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)))) > connection.Beam.bf Then Lc = connection.SecondaryBeam.tw / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                    End Select
                End If

                If connection.IsCustomized And If(connection.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(connection.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case connection.SectionIndex
                        Case BinaryResources.GetInt(0)
                            ' The column flange distance less Nbear is floored at a constant.
                            Lc = Math.Max(connection.ColumnFlange - results.Nbear, BinaryResources.GetDouble(16))
                        Case BinaryResources.GetInt(3)
                            Lc = connection.ColumnDepth * BinaryResources.GetDouble(11)
                    End Select
                End If
                If If(connection.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And connection.IsRigid And If(connection.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case connection.SectionIndex
                        Case BinaryResources.GetInt(0)
                            Lc = connection.SecondaryBeam.D / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                        Case BinaryResources.GetInt(3)
                            Lc = BinaryResources.GetDouble(431) * connection.SecondaryBeam.bf / Math.Cos(connection.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            If (connection.SecondaryBeam.D - connection.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)))) > connection.Beam.bf Then Lc = connection.SecondaryBeam.tw / Math.Cos(connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                    End Select
                    ' Only this block adds the plate thickness to Lc.
                    Lc += connection.PlateMaterial.T
                End If
                'item 2 and 3
                'Equation K1-9; Tension
                If connection.IsPreloaded <> True Then

                    ' Without preload, the full web-yield expression applies while the axial load
                    ' is at most a fraction of Pyf. Beyond that, it is multiplied by a bracket
                    ' that falls as AxialLoad / Pyf grows.
                    If AxialLoad <= BinaryResources.GetDouble(22) * Pyf Then
                        Pr = BinaryResources.GetDouble(111) * connection.Beam.Fy * connection.Beam.D * connection.Beam.tw
                        tsCalc = "Equation K1-9 (AISC SPECIFICATION)"
                    Else
                        Pr = BinaryResources.GetDouble(111) * connection.Beam.Fy * connection.Beam.D * connection.Beam.tw * (BinaryResources.GetDouble(52) - AxialLoad / Pyf)
                        tsCalc = "Equation K1-9(b) (AISC SPECIFICATION)"
                    End If
                End If
                'Item4
                If connection.IsPreloaded = True Then
                    ' With preload, the bracket gains a term bf·tf^n/(Lc·D·tw). When no block
                    ' above set Lc, that term divides by zero, so Pr is not finite.
                    If AxialLoad <= BinaryResources.GetDouble(234) * Pyf Then
                        Pr = BinaryResources.GetDouble(111) * connection.Beam.Fy * connection.Beam.D * connection.Beam.tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * connection.Beam.bf * ttemp ^ BinaryResources.GetDouble(11) / (Lc * connection.Beam.D * connection.Beam.tw))
                        tsCalc = "Equation K1-10 (AISC SPECIFICATION)"
                    Else
                        Pr = BinaryResources.GetDouble(111) * connection.Beam.Fy * connection.Beam.D * connection.Beam.tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * connection.Beam.bf * ttemp ^ BinaryResources.GetDouble(11) / (Lc * connection.Beam.D * connection.Beam.tw))
                        ' Above the higher axial ratio, the same value is scaled by a factor that
                        ' decreases with AxialLoad / Pyf.
                        Pr = Pr * (BinaryResources.GetDouble(1014) - BinaryResources.GetDouble(51) * AxialLoad / Pyf)
                        tsCalc = "Equation K1-10(b) (AISC SPECIFICATION)"
                    End If
                End If
                k1_9.EquationName = "Stiffener Str. " + tsCalc

            Catch
                Pr = BinaryResources.GetDouble(8)
                tsCalc = "No Load or Geometry Provided. Cannot Check Beam's Web"
            End Try
            ' The label is assigned after the Try, so the fallback message from the Catch also
            ' reaches EquationName.
            k1_9.EquationName = "Stiffener Str. " + tsCalc
            ' Only ResistanceProvided carries rPhi. The required force below uses the unfactored
            ' Pr.
            k1_9.ResistanceProvided = Pr * rPhi
            ' Py is the web shear demand returned by WebShear from connection.Vy, both forces and
            ' the load.
            Py = WebShear(connection, connection.Vy, compressionForce, tensionForce, load)
            Dim theta As Double
            Try
                ' theta is the angle whose tangent is EffectiveDb over the beam depth. If that
                ' call throws, a constant angle is used instead.
                theta = Math.Atan(EffectiveDb(connection, results) / connection.Beam.D)
            Catch
                theta = BinaryResources.GetDouble(231)
            End Try
            ' The stiffener must carry the part of Py that exceeds Pr, resolved along theta.
            ' Math.Max keeps the result from going below the threshold constant when Pr exceeds
            ' Py.
            k1_9.StiffenerForceReqT = Math.Max(BinaryResources.GetDouble(8), (Py - Pr) / Math.Cos(theta))
            ' The same force is recorded as the compression requirement.
            k1_9.StiffenerForceReqC = k1_9.StiffenerForceReqT
            Return k1_9
        End Function
        Public Function LRFD2000_SetEquationNames(ByVal equation As Integer) As String
            Dim tStr As String

            ' Selection uses equation less an offset. Shifted values 0 to 3 give the unshifted
            ' number, 4 and 5 map to K1-1 and K1-2, and anything else gives the shifted number.
            ' For example, an equation whose shifted value is 5 is named "AISC K1-2".
            Select Case equation - BinaryResources.GetInt(0)
                Case 0, 1, 2, 3
                    tStr = "AISC K1-" & CStr(equation)
                Case 4
                    tStr = "AISC K1-1"
                Case 5
                    tStr = "AISC K1-2"
                Case Else
                    tStr = "AISC K1-" & CStr(equation - BinaryResources.GetInt(0))
            End Select
            ' The name is returned by assigning to the function name.
            LRFD2000_SetEquationNames = tStr
        End Function

        ''' <summary>
        ''' The stiffener equations read results.Pbf, results.PbfTension and, in places,
        ''' results.Nbear. The end-plate and weld steps therefore run first, and reordering the
        ''' calls would change those inputs.
        ''' </summary>
        Public Sub DesignLrfd13(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)

            ' The Boolean flag comes from a constant compared with zero. DesignAISC_360_16 passes
            ' a flag computed from a different constant, so the two design paths call
            ' LRFDEndPlateDesign with their own flags.
            LRFDEndPlateDesign(connection, results, load, BinaryResources.GetInt(1) <> 0)
            ' Exactly one of these runs: a customized connection gets double web angles, any other
            ' gets the weld check.
            If (connection.IsCustomized = True) Then DesignDoubleWebAngles(connection)
            If (connection.IsCustomized = False) Then WeldCheck(connection, results, load)
            ' Results are appended to STIFFEQ in equation order without clearing the list, so a
            ' second call on the same results appends a second set.
            results.STIFFEQ.Add(LRFDEquationK1_1(connection, results.Pbf, results.PbfTension, results))
            results.STIFFEQ.AddRange(LRFDEquationK1_2_3(connection, results.Pbf, results.PbfTension, results))
            results.STIFFEQ.AddRange(LRFDEquationK1_4_5(connection, results.Pbf, results.PbfTension, results))
            results.STIFFEQ.AddRange(LRFDEquationK1_6_7(connection, results.Pbf, results.PbfTension, results))
            results.STIFFEQ.Add(LRFDEquationK1_8(connection, results.Pbf, results.PbfTension))
            results.STIFFEQ.Add(LRFDEquationK1_9(connection, results.Pbf, results.PbfTension, results, load))

            ' Stiffener design runs only after the whole equation list is built.
            LRFDSTiffenerDesign(connection, results.Pbf, results.PbfTension, results)

        End Sub
        Public Sub DesignAISC_360_16(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad, ByRef Metric As Boolean)
            Dim rPhi As Double = BinaryResources.GetDouble(247) 'Strength Reduction Factor
            Dim rPhi2 As Double = BinaryResources.GetDouble(9)
            Dim rPhi3 As Double = BinaryResources.GetDouble(234)
            Dim rPhi4 As Double = BinaryResources.GetDouble(251)
            Dim rPhi5 As Double = BinaryResources.GetDouble(247)
            Dim rPhi6 As Double = BinaryResources.GetDouble(247)
            Dim rPhi7 As Double = BinaryResources.GetDouble(9)
            ' The metric branch replaces every factor. The value of rPhi4 also matters in
            ' LRFD13_EquationJ10_6_7, which compares it with a constant to choose how the moment
            ' is tested.
            If Metric = True Then
                rPhi = BinaryResources.GetDouble(1595)
                rPhi2 = BinaryResources.GetDouble(431)
                rPhi3 = BinaryResources.GetDouble(17)
                rPhi4 = BinaryResources.GetDouble(3069)
                rPhi5 = BinaryResources.GetDouble(1595)
                rPhi6 = BinaryResources.GetDouble(1595)
                rPhi7 = BinaryResources.GetDouble(230)
            End If
            '* Design Main Plate
            LRFDEndPlateDesign(connection, results, load, BinaryResources.GetInt(0) <> 0)
            '* Design Angles if Required
            If (connection.IsCustomized = True) Then DesignDoubleWebAngles(connection)
            ' Exactly one of the two runs, decided by IsCustomized.
            If (connection.IsCustomized = False) Then WeldCheck(connection, results, load)

            ' Each factor goes to one equation group, in order; J10-9 receives two of them, rPhi6
            ' and rPhi7.
            results.STIFFEQ.Add(LRFD13_EquationJ10_1(connection, results.Pbf, results.PbfTension, results, rPhi))
            results.STIFFEQ.AddRange(LRFD13_EquationJ10_2_3(connection, results.Pbf, results.PbfTension, results, rPhi2))
            results.STIFFEQ.AddRange(LRFD13_EquationJ10_4_5(connection, results.Pbf, results.PbfTension, results, rPhi3))
            results.STIFFEQ.AddRange(LRFD13_EquationJ10_6_7(connection, results.Pbf, results.PbfTension, rPhi4))
            results.STIFFEQ.Add(LRFD13_EquationJ10_8(connection, results.Pbf, results.PbfTension, rPhi5))
            results.STIFFEQ.Add(LRFD13_EquationJ10_9(connection, results.Pbf, results.PbfTension, results, load, rPhi6, rPhi7))

            ' Metric is passed on, so stiffener design uses the same unit set as the factors
            ' above.
            AISC_360_16_STiffenerDesign(connection, results.Pbf, results.PbfTension, results, Metric)
        End Sub
        ''' <summary>
        ''' With no return type declared, this returns Object, and callers wrap it in CStr. The Case
        ''' values are read at run time and checked in order, so the first match wins. Values above
        ''' the last fixed id get the shifted number, and anything left unmatched gets an empty
        ''' string.
        ''' </summary>
        Public Function LRFD13_SetEquationNames(ByVal equation As Integer)
            Dim tStr As Object

            Select Case equation
                Case BinaryResources.GetInt(0), BinaryResources.GetInt(3), BinaryResources.GetInt(2), BinaryResources.GetInt(15)
                    tStr = "AISC J10-" & CStr(equation)
                Case BinaryResources.GetInt(16)
                    tStr = "AISC J10-13"
                Case BinaryResources.GetInt(17)
                    tStr = "AISC J10-14"
                Case Is > BinaryResources.GetInt(17)
                    tStr = "AISC J10-" & CStr(equation - BinaryResources.GetInt(0))
                Case Else
                    tStr = ""
            End Select
            LRFD13_SetEquationNames = tStr
        End Function
        Public Function LRFD13_EquationJ10_1(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef results As SteelConnection.ConnectionResults, ByRef rPHI As Double) As SteelConnection.StiffenerEquation
            Dim bf As Double
            Dim ldOrEff As Double
            ' Pbf is the smaller signed force. The check below runs only when that value is below
            ' the threshold, and it works with its magnitude.
            Dim Pbf = Math.Min(compressionForce, tensionForce)
            Dim stiff = New SteelConnection.StiffenerEquation(BinaryResources.GetInt(0))
            stiff.EquationName = CStr(LRFD13_SetEquationNames(stiff.Equation))
            ' The factor bf is chosen by edge mode. Any edge mode without a case here, a rigid
            ' connection or an unmatched SectionIndex leaves bf at zero, so Pr is zero and any
            ' nonzero force requires a stiffener.
            Select Case connection.PlateEdgeMode - BinaryResources.GetInt(0)
                Case 0
                    bf = BinaryResources.GetDouble(17)
                Case 1
                    bf = BinaryResources.GetDouble(9)
                Case 2
                    If connection.IsRigid <> True Then
                        Select Case connection.SectionIndex
                            Case BinaryResources.GetInt(0)
                                ' ldOrEff is the span length less the projected secondary depth.
                                ' The Boolean times the angle converts to -1 or 0 as in K1-9. A
                                ' distance below a multiple of tf selects the first factor
                                ' constant.
                                ldOrEff = connection.SpanLength - connection.SecondaryBeam.D / Math.Cos((If(connection.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))) * connection.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                If ldOrEff < connection.Beam.tf * BinaryResources.GetDouble(85) Then
                                    bf = BinaryResources.GetDouble(17)
                                Else
                                    bf = BinaryResources.GetDouble(9)
                                End If
                            Case BinaryResources.GetInt(3)
                                ldOrEff = connection.SpanLength - connection.SecondaryBeam.bf / Math.Cos((If(connection.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))) * connection.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                If ldOrEff < connection.Beam.tf * BinaryResources.GetDouble(85) Then
                                    bf = BinaryResources.GetDouble(17)
                                Else
                                    bf = BinaryResources.GetDouble(9)
                                End If
                        End Select
                    End If
            End Select
            ' The test is reversed from the other checks: a Pbf at or above the threshold marks
            ' this equation not applicable.
            If Pbf >= BinaryResources.GetDouble(8) Then
                stiff.StiffenersRequired = -1
            Else
                Dim Pr = bf * rPHI * BinaryResources.GetDouble(1874) * (connection.Beam.tf ^ BinaryResources.GetDouble(11)) * connection.Beam.Fy
                stiff.ResistanceProvided = Pr
                ' A shortfall is recorded on the tension side, as the magnitude of Pbf less Pr.
                If Pr < Math.Abs(Pbf) Then
                    stiff.StiffenersRequired = BinaryResources.GetInt(0)
                    stiff.StiffenerForceReqT = Math.Abs(Pbf) - Pr
                End If
            End If
            Return stiff
        End Function
        Public Function LRFD13_EquationJ10_2_3(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef results As SteelConnection.ConnectionResults, ByRef rPHI As Double) As List(Of SteelConnection.StiffenerEquation)
            Dim Str As Double
            ' Here Pbf uses magnitudes, unlike the other checks, which take the signed maximum.
            Dim Pbf = Math.Max(Math.Abs(compressionForce), Math.Abs(tensionForce))
            Dim stiffA As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(3))
            stiffA.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(3)))
            Dim stiffB As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(2))
            stiffB.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(2)))
            Dim lDO As Double
            ' lDO is set only for edge modes other than these two. Otherwise it stays zero in the
            ' span test below.
            If connection.PlateEdgeMode <> BinaryResources.GetInt(3) AndAlso connection.PlateEdgeMode <> BinaryResources.GetInt(0) Then
                If connection.SectionIndex = BinaryResources.GetInt(0) Then lDO = connection.SecondaryBeam.D / BinaryResources.GetDouble(11)
                If connection.SectionIndex = BinaryResources.GetInt(3) Then lDO = connection.SecondaryBeam.bf / BinaryResources.GetDouble(11)
            End If
            ' stiffA applies when the edge mode equals the first constant. It also applies when
            ' the mode is not the excluded one, unless that mode equals GetInt(2) with SpanLength
            ' at most D plus lDO. Everything else uses stiffB; for example, a GetInt(2) mode with
            ' a short span falls to stiffB.
            If connection.PlateEdgeMode = BinaryResources.GetInt(3) OrElse (connection.PlateEdgeMode <> BinaryResources.GetInt(0) AndAlso Not (connection.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso Not connection.SpanLength > connection.Beam.D + lDO)) Then
                ' Strength is (constant·k + Nbear)·Fy·tw·rPHI. The stiffB branch uses the same
                ' form with a different multiplier on k.
                Str = (BinaryResources.GetDouble(60) * connection.Beam.k + results.Nbear) * connection.Beam.Fy * connection.Beam.tw * rPHI
                stiffA.ResistanceProvided = Str
                If Str < Pbf Then
                    stiffA.StiffenersRequired = BinaryResources.GetInt(0)
                    ' Tension counts only when tensionForce is below the threshold and its
                    ' magnitude exceeds Str; compression counts only when compressionForce is
                    ' above the threshold. A positive tensionForce therefore never produces a
                    ' tension requirement.
                    If tensionForce < BinaryResources.GetDouble(8) And Math.Abs(tensionForce) > Str Then stiffA.StiffenerForceReqT = Math.Abs(tensionForce) - Str
                    If compressionForce > BinaryResources.GetDouble(8) And compressionForce > Str Then stiffA.StiffenerForceReqC = compressionForce - Str
                End If
                stiffB.StiffenersRequired = -1
            Else
                Str = (BinaryResources.GetDouble(101) * connection.Beam.k + results.Nbear) * connection.Beam.Fy * connection.Beam.tw * rPHI
                stiffB.ResistanceProvided = Str
                If Str < Pbf Then
                    stiffB.StiffenersRequired = BinaryResources.GetInt(0)
                    If tensionForce < BinaryResources.GetDouble(8) And Math.Abs(tensionForce) > Str Then stiffB.StiffenerForceReqT = Math.Abs(tensionForce) - Str
                    If compressionForce > BinaryResources.GetDouble(8) And compressionForce > Str Then stiffB.StiffenerForceReqC = compressionForce - Str
                End If
                stiffA.StiffenersRequired = -1
            End If
            Return New List(Of SteelConnection.StiffenerEquation)({stiffA, stiffB})
        End Function
        Public Function LRFD13_EquationJ10_4_5(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef results As SteelConnection.ConnectionResults, ByRef rPHI As Double) As List(Of SteelConnection.StiffenerEquation)
            ' Pbf is the signed maximum. If both forces are below the threshold, all three
            ' equations are marked not applicable.
            Dim Pbf = Math.Max(compressionForce, tensionForce)
            Dim stiffA = New SteelConnection.StiffenerEquation(BinaryResources.GetInt(15))
            Dim stiffB = New SteelConnection.StiffenerEquation(BinaryResources.GetInt(16))
            Dim stiffC = New SteelConnection.StiffenerEquation(BinaryResources.GetInt(17))
            stiffA.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(15)))
            stiffB.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(16)))
            stiffC.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(17)))
            Dim phiEtc As Double = BinaryResources.GetDouble(9)
            Dim Str As Double
            Dim lDO As Double
            If Pbf < BinaryResources.GetDouble(8) Then
                stiffA.StiffenersRequired = -1
                stiffB.StiffenersRequired = -1
                stiffC.StiffenersRequired = -1
            Else
                ' lDO follows the same rule as in J10-2/3, but the span test below compares
                ' against D divided by a constant plus lDO, not D plus lDO.
                If connection.PlateEdgeMode <> BinaryResources.GetInt(3) AndAlso connection.PlateEdgeMode <> BinaryResources.GetInt(0) Then
                    If connection.SectionIndex = BinaryResources.GetInt(0) Then lDO = connection.SecondaryBeam.D / BinaryResources.GetDouble(11)
                    If connection.SectionIndex = BinaryResources.GetInt(3) Then lDO = connection.SecondaryBeam.bf / BinaryResources.GetDouble(11)
                End If
                If connection.PlateEdgeMode = BinaryResources.GetInt(3) OrElse (connection.PlateEdgeMode <> BinaryResources.GetInt(0) AndAlso Not (connection.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso Not connection.SpanLength > connection.Beam.D / BinaryResources.GetDouble(11) + lDO)) Then
                    ' Str is rPHI times a constant times a power of tw, times a bracket built from
                    ' Nbear/D and a power of tw/tf, times a power of E·Fy·tf/tw, times phiEtc.
                    Str = rPHI * BinaryResources.GetDouble(155) * (connection.Beam.tw ^ BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (results.Nbear / connection.Beam.D) * (connection.Beam.tw / connection.Beam.tf) ^ BinaryResources.GetDouble(83)) * (connection.Beam.E * connection.Beam.Fy * connection.Beam.tf / connection.Beam.tw) ^ BinaryResources.GetDouble(17) * phiEtc
                    stiffA.ResistanceProvided = Str

                    ' The "not required" code is stored first and changed only on a shortfall.
                    stiffA.StiffenersRequired = BinaryResources.GetInt(1)
                    ' The comparison reads results.Pbf, while the shortfall uses the local Pbf.
                    ' When DesignAISC_360_16 calls this, they are equal only when results.Pbf is
                    ' not below results.PbfTension.
                    If results.Pbf > Str Then
                        stiffA.StiffenersRequired = BinaryResources.GetInt(0)
                        stiffA.StiffenerForceReqC = Pbf - Str
                    End If

                    stiffB.StiffenersRequired = -1
                    stiffC.StiffenersRequired = -1
                Else
                    ' The Nbear/D ratio picks stiffB or stiffC, and the two tests are
                    ' complementary. A NaN ratio, zero Nbear over zero D, fails both and leaves
                    ' stiffB and stiffC at their defaults.
                    If results.Nbear / connection.Beam.D <= BinaryResources.GetDouble(82) Then
                        Str = rPHI * BinaryResources.GetDouble(22) * (connection.Beam.tw ^ BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (results.Nbear / connection.Beam.D) * (connection.Beam.tw / connection.Beam.tf) ^ BinaryResources.GetDouble(83)) * (connection.Beam.E * connection.Beam.Fy * connection.Beam.tf / connection.Beam.tw) ^ BinaryResources.GetDouble(17) * phiEtc

                        stiffB.ResistanceProvided = Str
                        stiffA.StiffenersRequired = -1
                        stiffB.StiffenersRequired = BinaryResources.GetInt(1)
                        stiffC.StiffenersRequired = -1
                        ' The equation not used gets its ResistanceProvided set to the threshold
                        ' constant.
                        stiffC.ResistanceProvided = BinaryResources.GetDouble(8)
                        If results.Pbf > Str Then
                            stiffB.StiffenersRequired = BinaryResources.GetInt(0)
                            stiffB.StiffenerForceReqC = Pbf - Str
                        End If
                    End If
                    If results.Nbear / connection.Beam.D > BinaryResources.GetDouble(82) Then
                        ' The stiffC form replaces the Nbear/D term in the bracket with a multiple
                        ' of Nbear/D less a constant.
                        Str = rPHI * BinaryResources.GetDouble(22) * (connection.Beam.tw ^ BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(9) + (BinaryResources.GetDouble(15) * results.Nbear / connection.Beam.D - BinaryResources.GetDouble(82)) * (connection.Beam.tw / connection.Beam.tf) ^ BinaryResources.GetDouble(83)) * (connection.Beam.E * connection.Beam.Fy * connection.Beam.tf / connection.Beam.tw) ^ BinaryResources.GetDouble(17) * phiEtc

                        stiffC.ResistanceProvided = Str
                        stiffA.StiffenersRequired = -1
                        stiffB.StiffenersRequired = -1
                        stiffC.StiffenersRequired = BinaryResources.GetInt(1)
                        stiffB.ResistanceProvided = BinaryResources.GetDouble(8)
                        If results.Pbf > Str Then
                            stiffC.StiffenersRequired = BinaryResources.GetInt(0)
                            stiffC.StiffenerForceReqC = Pbf - Str
                        End If
                    End If
                    ' stiffA is marked not applicable whichever of B or C ran.
                    stiffA.StiffenersRequired = -1
                End If
            End If
            Return New List(Of SteelConnection.StiffenerEquation)({stiffA, stiffB, stiffC})
        End Function
        Public Function LRFD13_EquationJ10_6_7(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef rPHI As Double) As List(Of SteelConnection.StiffenerEquation)
            Dim rPHI2 As Double = BinaryResources.GetDouble(3068) 'Strength Reduction Factor
            Dim Pr, Pbf, Msx, L As Double
            ' Msx, the section modulus times Fy, is the moment the applied moment is tested
            ' against.
            Msx = connection.Beam.Sxx * connection.Beam.Fy
            ' DesignAISC_360_16 passes rPhi4, and in the non-metric set that is this same
            ' constant, so the moment is compared directly. A different factor gets the
            ' scaled-moment comparison. Reaching the limit multiplies rPHI2 by a constant.
            If rPHI = BinaryResources.GetDouble(251) Then
                If connection.Moment >= Msx Then rPHI2 = rPHI2 * BinaryResources.GetDouble(17)
            Else
                If BinaryResources.GetDouble(83) * connection.Moment >= Msx Then rPHI2 = rPHI2 * BinaryResources.GetDouble(17)
            End If
            Dim k1_6 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(18))
            Dim k1_7 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(19))
            ' Both names come from LRFD13_SetEquationNames, using the same ids given to the
            ' constructors.
            k1_6.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(18)))
            k1_7.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(19)))
            k1_6.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(18)))
            k1_7.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(19)))
            ' Pbf is the signed maximum. If both forces are below the threshold, neither equation
            ' is checked.
            Pbf = Math.Max(compressionForce, tensionForce)
            If Pbf < BinaryResources.GetDouble(8) Then
                k1_6.StiffenersRequired = -1
                k1_7.StiffenersRequired = -1
            Else
                ' L is the same ratio as c1 in LRFDEquationK1_6_7, and the branches below mirror
                ' that method, except that Pr also carries rPHI2.
                L = connection.Beam.T / connection.Beam.tw / ((connection.Tension * BinaryResources.GetDouble(95)) / connection.Beam.bf)
                ' The first branch needs IsSymmetric and L above one limit; the second needs
                ' IsSymmetric and L below another. Anything else, including L between the limits,
                ' marks both equations not applicable.
                If connection.IsSymmetric And If(Not L <= BinaryResources.GetDouble(890), 1, 0) = BinaryResources.GetInt(1) Then
                    Pr = rPHI * rPHI2 * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * connection.Beam.tf / connection.Beam.T ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * (connection.Beam.T / connection.Beam.tw / (connection.Tension * BinaryResources.GetDouble(95) / connection.Beam.bf)) ^ BinaryResources.GetDouble(43))
                    k1_6.ResistanceProvided = Pr
                    If Pr < Pbf Then
                        k1_6.StiffenersRequired = BinaryResources.GetInt(0)
                        k1_6.StiffenerForceReqC = Pbf - Pr
                    End If
                    k1_7.StiffenersRequired = -1
                ElseIf If(connection.IsSymmetric, 1, 0) = BinaryResources.GetInt(1) And L < BinaryResources.GetDouble(475) Then
                    Pr = rPHI * rPHI2 * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * connection.Beam.tf / connection.Beam.T ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(22) * (connection.Beam.T / connection.Beam.tw / (connection.Tension * BinaryResources.GetDouble(95) / connection.Beam.bf)) ^ BinaryResources.GetDouble(43))
                    k1_7.ResistanceProvided = Pr
                    If Pr < Pbf Then
                        k1_7.StiffenersRequired = BinaryResources.GetInt(0)
                        k1_7.StiffenerForceReqC = Pbf - Pr
                    End If
                    k1_6.StiffenersRequired = -1
                Else
                    k1_6.StiffenersRequired = -1
                    k1_7.StiffenersRequired = -1
                End If
            End If
            Return New List(Of SteelConnection.StiffenerEquation)({k1_6, k1_7})
        End Function
        Public Function LRFD13_EquationJ10_8(ByRef connection As SteelConnection.ConnectionInput, compressionForce As Double, tensionForce As Double, ByRef rPHI As Double) As SteelConnection.StiffenerEquation
            Dim Pbf, Pr As Double
            Pbf = Math.Max(compressionForce, tensionForce)
            Dim k1_8 = New SteelConnection.StiffenerEquation(BinaryResources.GetInt(20))
            k1_8.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(20)))
            Dim phiEtc As Double = BinaryResources.GetDouble(9)
            ' This test uses <=, as K1-8 does, so a Pbf exactly at the threshold is not checked.
            If Pbf <= BinaryResources.GetDouble(8) Then
                k1_8.StiffenersRequired = -1
            Else
                ' Pr scales with a power of tw and a power of E·Fy, inversely with T, and is also
                ' multiplied by phiEtc.
                Pr = rPHI * BinaryResources.GetDouble(306) * (connection.Beam.tw ^ BinaryResources.GetDouble(43)) * (connection.Beam.E * connection.Beam.Fy) ^ BinaryResources.GetDouble(17) / connection.Beam.T * phiEtc
                k1_8.ResistanceProvided = Pr
                ' The "not required" code is set first and replaced only when Pbf exceeds Pr, so
                ' equality passes.
                k1_8.StiffenersRequired = BinaryResources.GetInt(1)
                If Pbf > Pr Then
                    k1_8.StiffenersRequired = BinaryResources.GetInt(0)
                    k1_8.StiffenerForceReqC = Pbf - Pr
                End If
            End If
            Return k1_8
        End Function
    End Class
End Module
