Imports System.Math

Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner
        ' ConnectionInput.WeldDesignation: 0 the E70 electrode, 1 the E6013 one (the two codes the
        ' weld routines select).
        Private Enum eWeldType
            ''' <summary>
            ''' WeldStrength matches designation 1 through this member, while designation 0 is
            ''' matched as a bare Case 0; any other designation matches no case and leaves the strut
            ''' weld values as they were.
            ''' </summary>
            E6013 = 1
        End Enum
        ' The resistance factor of yielding under the combined (von Mises) stress of an end plate
        ' weld, 0.9 as for yielding in LRFD; stud anchors take the 0.75 of fracture instead.
        Private Const phi_vonmises As Double = 0.9

        ''' <summary>
        ''' CalculateConnection routes on this value: 0 goes to DesignASD, 1 to DesignLRFD, 2 (the
        ''' starting value) to DesignLrfd13, and 3 and 4 to DesignAISC_360_16 with False and True;
        ''' any other value runs no design step. DeterminePbf also reads it: 0 takes fasd from
        ''' connection.Tolerance, 1 and 2 use 1.67, and other modes leave the local fasd at 0 and
        ''' results.fasd untouched.
        ''' </summary>
        Public CheckMode As Integer = 2
        Public IsChecked As Boolean = False
        Public IsSafe As Boolean = False
        ''' <summary>
        ''' ModeThree and ModeFour equal the CheckMode values that CalculateConnection sends to
        ''' DesignAISC_360_16 without and with its final True flag.
        ''' </summary>
        Public Const ModeThree As Integer = 3
        Public Const ModeFour As Integer = 4
        Public Const ModeFive As Integer = 5

        ''' <summary>
        ''' Builds the label by joining the prefix and the number for every input, so 5 gives "Eq.
        ''' 9-5"; the ByRef argument is only read.
        ''' </summary>
        Public Shared Function ASDequationName(ByRef equationNumber As Integer) As String
            Return "Eq. 9-" & equationNumber
        End Function

        ''' <summary>
        ''' Numbers below 16 and from 18 up map straight to "Eq. 9-n", so 12 gives "Eq. 9-12" and 20
        ''' gives "Eq. 9-20"; only 16 and 17 get special labels.
        ''' </summary>
        Public Shared Function LRFDequationName(ByRef equationNumber As Integer) As String

            If equationNumber < 16 Then
                Return "Eq. 9-" & equationNumber
            ElseIf equationNumber >= 18 Then
                ' Arithmetic binds tighter than &, so the subtraction runs before the join and 18
                ' still yields "Eq. 9-18".
                Return "Eq. 9-" & equationNumber - 0
            Else
                ' Only 16 and 17 can reach this Select: 16 becomes "Eq. J8-4" and 17 becomes "Eq.
                ' 9-15".
                Select Case equationNumber
                    Case 16
                        Return "Eq. J8-4"
                    Case 17
                        Return "Eq. 9-15"
                    Case Else
                        Return ""
                End Select
            End If

        End Function

        ''' <summary>
        ''' Works in base units in place: it converts the input and load in, runs WeldStrength,
        ''' DetermineNbearing and DeterminePbf in that order, runs the CheckMode design step, and
        ''' converts everything back. The first three steps run before the design routine, so that
        ''' routine receives results that already hold the weld strengths, Nbear and the Pbf values.
        ''' </summary>
        Public Sub CalculateConnection(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults, ByVal load As BeamLoadFunctions.BeamLoad, ByRef options As ProjectInfoHelper.ProjectInfo2)

            'Initialize IsCalculatedFlag
            UnitConversions.IsCalculated = True

            'Convert units if necessary
            '-------------------------------------------------------------------------------
            Dim unitConvertor As UnitConversions.UnitConversion
            ' UnitSystem 0 is taken as the base system, so nothing is converted for it. Results
            ' are not converted on the way in because every value in them is written by the steps
            ' below in base units.
            If options.UnitSystem > 0 Then
                unitConvertor = UnitConversions.DetermineUnitConvertor(options.UnitSystem, 0)
                connection.ModifyUnits(unitConvertor, True)
                SteelBeamXml.ModifyUnits_BeamLoad(load, unitConvertor, True)
            End If

            '-------------------------------------------------------------------------------
            'Determine the weld strength
            WeldStrength(connection, results)

            'Determine Surrounded bearing length if exists
            DetermineNbearing(connection, results)

            'Determine the ultimate strength in tension
            DeterminePbf(connection, results, load)

            'Design connection
            Select Case CheckMode
                Case 0
                    DesignASD(connection, results, load)
                Case 1
                    DesignLRFD(connection, results, load)
                Case 2
                    DesignLrfd13(connection, results, load)
                Case 3
                    DesignAISC_360_16(connection, results, load, False)
                Case 4
                    DesignAISC_360_16(connection, results, load, True)
            End Select

            'Convert units if necessary
            'Units must be always in m, KN,KN.m, deg, C regardless of the unit system
            UnitConversions.IsCalculated = False
            ' This mirrors the inbound conversion from 0 to the user's system. It also converts
            ' results, which were produced in base units, so the caller sees input, load and
            ' results in one system.
            If options.UnitSystem > 0 Then
                unitConvertor = UnitConversions.DetermineUnitConvertor(0, options.UnitSystem)
                connection.ModifyUnits(unitConvertor, True)
                SteelBeamXml.ModifyUnits_BeamLoad(load, unitConvertor, True)
                results.ModifyUnits(unitConvertor, True)
            End If

        End Sub

        ''' <summary>
        ''' Builds the secondary beam's strut section on the inclined plane. It stores the inertias,
        ''' area and fibre distances in results, and DeterminePbf's Pbf routines then read them.
        ''' Cases 2 and 3 of SectionIndex write nothing, so results keep whatever strut values they
        ''' held before.
        ''' </summary>
        Public Sub CalculateEffectiveStrutI(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults)
            Dim strutI_x As Double
            Dim strutI_z As Double
            ' Only Cos of these angles is used later, so their sign does not matter. A zero flag
            ' or zero angle gives Cos 1 and leaves every dimension unchanged. For example, 30
            ' degrees gives 0.5236 rad and Cos 0.866, so D = 10 projects to dp = 11.55.
            Dim BetaX As Double = -connection.HasWebStiffener * connection.PlateGap * PI / 180
            Dim BetaZ As Double = -connection.HasFlangeStiffener * connection.PlateOffset * PI / 180
            ' Widths measured across the inclined cut grow by 1/Cos of the flange angle, while
            ' depth and flange thickness grow by 1/Cos of the web angle.
            Dim bfp As Double = connection.SecondaryBeam.bf / Cos(BetaZ)
            Dim twp As Double = connection.SecondaryBeam.tw / Cos(BetaZ)
            Dim dp As Double
            Dim tfp As Double

            dp = connection.SecondaryBeam.D / Cos(BetaX)
            tfp = connection.SecondaryBeam.tf / Cos(BetaX)
            ' This is the depth left once 0.9 of the flange thickness is taken off. With dp 10 and
            ' tfp 0.5 it gives 9.55.
            Dim strutBT As Double = dp - 0.9 * tfp

            ' An I-shape is taken as the full bfp by dp rectangle minus the two voids beside the
            ' web. For bfp 6, dp 10, twp 0.3 and strutBT 9.55: 500 − 9.55³·5.7/12 = 500 − 413.7 =
            ' 86.3.
            strutI_x = bfp * dp ^ 3 / 12 - strutBT ^ 3 * (bfp - twp) / 12
            ' The flange strip, 0.9·tfp thick, is taken about its own axis, plus the web strip.
            ' With the numbers above: 0.45·216/12 = 8.1, plus 9.55·0.027/12 ≈ 0.02, so about 8.12.
            strutI_z = 0.9 * tfp * bfp ^ 3 / 12 + strutBT * twp ^ 3 / 12

            ' The gross area grows by both projections, so two non-zero angles enlarge it twice.
            Dim Aef As Double = connection.SecondaryBeam.A / (Cos(BetaX) * Cos(BetaZ))
            ' The non-rigid case bears on the supporting beam's depth, Beam.D. The IsRigid block
            ' below repeats this logic with PlateMaterial.B as the bearing width.
            If connection.IsRigid = False Then
                Select Case connection.SectionIndex
                    Case 2, 3
                    Case 0
                        Dim bw = connection.Beam.D
                        ' The extreme fibre distances are the bearing width and the depth divided
                        ' by 0.9. With bw 8, bfp 6 and dp 10 this gives Cz = 6.667 and Cx = 11.11.
                        results.StrutCz = Min(bw, bfp) / 0.9
                        results.StrutCx = dp / 0.9

                        ' When the flange overhangs the bearing width, the overhang is taken off
                        ' the inertias and the area. With bfp 6, bw 5 and tfp 0.5 the area drops
                        ' by 0.9·0.5·1 = 0.45.
                        If bfp > bw Then
                            Dim removedArea = 1.5 * (bfp - bw) * (dp ^ 3 - strutBT ^ 3)
                            strutI_x = strutI_x - removedArea
                            Dim removedArea2 = 0.9 * tfp * (bfp ^ 3 - bw ^ 3) / 12
                            strutI_z = strutI_z - removedArea2
                            removedArea = 0.9 * tfp * (bfp - bw)
                            Aef = Aef - removedArea
                        End If

                        ' An unslotted strut loses its web strip (strutBT by twp) from the area
                        ' and both inertias. With 9.55 by 0.3 that removes 2.865 of area.
                        If connection.IsSlotted = False Then
                            Aef = Aef - twp * (dp - 0.9 * tfp)
                            strutI_x = strutI_x - twp * (dp - 0.9 * tfp) ^ 3 / 12
                            strutI_z = strutI_z - (dp - 0.9 * tfp) * twp ^ 3 / 12
                        End If

                        results.StrutIefZ = strutI_z
                        results.StrutIefX = strutI_x
                        results.StrutAef = Aef
                    ' The section is turned here: the depth competes with the bearing width for
                    ' Cz, and the flange width sets Cx.
                    Case 1
                        Dim bw = connection.Beam.D
                        results.StrutCz = Min(bw, dp) / 0.9
                        results.StrutCx = bfp / 0.9


                        ' Partial overlap is when the depth exceeds bw but the reduced depth does
                        ' not. The part beyond bw is removed as a full bfp-wide rectangle, and the
                        ' web strip is removed as well, whatever IsSlotted is.
                        If dp > bw And strutBT < bw Then
                            Dim removedArea = (dp ^ 3 - bw ^ 3) * bfp / 12
                            strutI_x = strutI_x - removedArea
                            Dim removedArea2 = (dp - bw) * bfp ^ 3 / 12
                            strutI_z = strutI_z - removedArea2
                            Aef = Aef - (dp - bw) * bfp

                            Aef = Aef - twp * (dp - 0.9 * tfp)
                            strutI_x = strutI_x - twp * (dp - 0.9 * tfp) ^ 3 / 12
                            strutI_z = strutI_z - (dp - 0.9 * tfp) * twp ^ 3 / 12

                        End If

                        ' Comparisons share one precedence level and group left to right, so this
                        ' reads (strutBT >= bw) = True. It excludes the partial-overlap test
                        ' above, so at most one of the two blocks runs.
                        If dp > bw And strutBT >= bw = True Then
                            ' Only the web bears here, so the section becomes a bw by twp
                            ' rectangle. With bw 4 and twp 0.3, Aef = 1.2 and Cx becomes 0.3.
                            strutI_x = twp * bw ^ 3 / 12
                            strutI_z = bw * twp ^ 3 / 12
                            Aef = bw * twp
                            results.StrutCx = twp

                            If connection.IsSlotted = False Then
                                results.TextWarnings.Add("Eccentric force")
                            End If

                        End If

                        results.StrutIefZ = strutI_x
                        results.StrutIefX = strutI_z
                        results.StrutAef = Aef
                End Select
            End If

            ' The plate width replaces Beam.D as bw; every other step matches the non-rigid block.
            ' IsRigid is tested twice, so a Boolean value runs exactly one of the two blocks.
            If connection.IsRigid = True Then
                Select Case connection.SectionIndex
                    Case 2, 3
                    Case 0
                        Dim bw = connection.PlateMaterial.B
                        results.StrutCz = Min(bw, bfp) / 0.9
                        results.StrutCx = dp / 0.9

                        If bfp > bw Then
                            Dim removedArea = 1.5 * (bfp - bw) * (dp ^ 3 - strutBT ^ 3)
                            strutI_x = strutI_x - removedArea
                            Dim removedArea2 = 0.9 * tfp * (bfp ^ 3 - bw ^ 3) / 12
                            strutI_z = strutI_z - removedArea2
                            removedArea = 0.9 * tfp * (bfp - bw)
                            Aef = Aef - removedArea
                        End If

                        If connection.IsSlotted = False Then
                            Aef = Aef - twp * (dp - 0.9 * tfp)
                            strutI_x = strutI_x - twp * (dp - 0.9 * tfp) ^ 3 / 12
                            strutI_z = strutI_z - (dp - 0.9 * tfp) * twp ^ 3 / 12
                        End If

                        results.StrutIefZ = strutI_z
                        results.StrutIefX = strutI_x
                        results.StrutAef = Aef
                    Case 1
                        Dim bw = connection.PlateMaterial.B
                        results.StrutCz = Min(bw, dp) / 0.9
                        results.StrutCx = bfp / 0.9


                        If dp > bw And strutBT < bw Then
                            Dim removedArea = (dp ^ 3 - bw ^ 3) * bfp / 12
                            strutI_x = strutI_x - removedArea
                            Dim removedArea2 = (dp - bw) * bfp ^ 3 / 12
                            strutI_z = strutI_z - removedArea2
                            Aef = Aef - (dp - bw) * bfp

                            Aef = Aef - twp * (dp - 0.9 * tfp)
                            strutI_x = strutI_x - twp * (dp - 0.9 * tfp) ^ 3 / 12
                            strutI_z = strutI_z - (dp - 0.9 * tfp) * twp ^ 3 / 12

                        End If

                        If dp > bw And strutBT >= bw = True Then
                            strutI_x = twp * bw ^ 3 / 12
                            strutI_z = bw * twp ^ 3 / 12
                            Aef = bw * twp
                            results.StrutCx = twp

                            If connection.IsSlotted = False Then
                                results.TextWarnings.Add("Eccentric force")
                            End If

                        End If

                        results.StrutIefZ = strutI_x
                        results.StrutIefX = strutI_z
                        results.StrutAef = Aef
                End Select
            End If

        End Sub

        ''' <summary>
        ''' Bearing length is set only when EdgeIndex is 0 and the connection is rigid; otherwise
        ''' Nbear keeps its earlier value. The second test also holds whenever the first does, so a
        ''' rigid connection always ends with Nbear from NbearBasePlate, and the section-based value
        ''' is replaced.
        ''' </summary>
        Public Sub DetermineNbearing(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults)
            Dim betaz As Double = -connection.HasFlangeStiffener * connection.PlateOffset * PI / 180
            Dim betax As Double = -connection.HasWebStiffener * connection.PlateGap * PI / 180

            If connection.EdgeIndex = 0 Then
                If connection.IsRigid = True And connection.IsCustomized = True Then
                    Select Case connection.SectionIndex
                        Case 2, 3
                        Case 0
                            ' With tf 0.5 and a 30 degree web angle this gives 0.5 / 0.866 =
                            ' 0.577.
                            results.Nbear = connection.SecondaryBeam.tf / Cos(betax)
                        Case 1
                            ' With bf 6 and no flange angle this gives 6 / 3 = 2.
                            results.Nbear = connection.SecondaryBeam.bf / (3 * Cos(betaz))
                    End Select
                End If
                If connection.IsRigid = True Then
                    results.Nbear = NbearBasePlate(connection, connection.PlateMaterial.T)
                End If
            End If

        End Sub

        ''' <summary>
        ''' For rigid connections this first builds the strut section and then fills PbfTension, Pbf
        ''' and the four Pflange slots from it. Each Pbf routine reads StrutIef*, StrutAef and
        ''' StrutC* from results, so CalculateEffectiveStrutI must run first. A customized rigid
        ''' connection runs both If blocks; the second repeats the same calls, so the stored values
        ''' do not change.
        ''' </summary>
        Public Sub DeterminePbf(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)
            Dim fasd As Double

            Select Case CheckMode
                Case 0
                    fasd = connection.Tolerance
                    results.fasd = connection.Tolerance
                Case 1, 2
                    results.fasd = 1.67
                    fasd = 1.67
            End Select

            If connection.IsRigid = True And connection.IsCustomized = True Then
                CalculateEffectiveStrutI(connection, results)
                Select Case connection.SectionIndex
                    Case 2, 3
                    Case 0
                        ' PbfTension scales by results.fasd and Pbf by the local fasd; the two
                        ' agree in modes 0 to 2. With fasd 1.67 and a routine result of 100, each
                        ' becomes 1.67·0.9·100 = 150.3.
                        results.PbfTension = (results.fasd * 0.9 * PbfTensionStrut1NoBasePlate(connection, 1.67, results, load))
                        results.Pbf = fasd * 0.9 * PbfCompressionStrut1NoBasePlate(connection, 1.67, results, load)

                        ' The Pflange slots store the unscaled routine results, one with pd 1.67
                        ' and one with pd 2.5, so only the weight on the minor-axis moment differs
                        ' between the Strut1 and Strut2 slots.
                        results.Pflange(ePflange_Compression_Strut1) = PbfCompressionStrut1NoBasePlate(connection, 1.67, results, load)

                        results.Pflange(ePflange_Compression_Strut2) = PbfCompressionStrut1NoBasePlate(connection, 2.5, results, load)

                        results.Pflange(ePflange_Tension_Strut1) = PbfTensionStrut1NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Tension_Strut2) = PbfTensionStrut1NoBasePlate(connection, 2.5, results, load)
                    Case 1
                        results.PbfTension = (results.fasd * 0.9 * PbfTensionStrut2NoBasePlate(connection, 1.67, results, load))
                        results.Pbf = fasd * 0.9 * PbfCompressionStrut2NoBasePlate(connection, 1.67, results, load)

                        results.Pflange(ePflange_Compression_Strut1) = PbfCompressionStrut2NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Compression_Strut2) = PbfCompressionStrut2NoBasePlate(connection, 2.5, results, load)
                        results.Pflange(ePflange_Tension_Strut1) = PbfTensionStrut2NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Tension_Strut2) = PbfTensionStrut2NoBasePlate(connection, 2.5, results, load)
                End Select
            End If

            If connection.IsRigid = True Then
                CalculateEffectiveStrutI(connection, results)
                Select Case connection.SectionIndex
                    Case 2, 3
                    Case 0
                        results.PbfTension = (results.fasd * 0.9 * PbfTensionStrut1NoBasePlate(connection, 1.67, results, load))
                        results.Pbf = fasd * 0.9 * PbfCompressionStrut1NoBasePlate(connection, 1.67, results, load)

                        results.Pflange(ePflange_Compression_Strut1) = PbfCompressionStrut1NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Compression_Strut2) = PbfCompressionStrut1NoBasePlate(connection, 2.5, results, load)

                        results.Pflange(ePflange_Tension_Strut1) = PbfTensionStrut1NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Tension_Strut2) = PbfTensionStrut1NoBasePlate(connection, 2.5, results, load)
                    Case 1
                        results.PbfTension = (results.fasd * 0.9 * PbfTensionStrut2NoBasePlate(connection, 1.67, results, load))
                        results.Pbf = fasd * 0.9 * PbfCompressionStrut2NoBasePlate(connection, 1.67, results, load)

                        results.Pflange(ePflange_Compression_Strut1) = PbfCompressionStrut2NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Compression_Strut2) = PbfCompressionStrut2NoBasePlate(connection, 2.5, results, load)

                        results.Pflange(ePflange_Tension_Strut1) = PbfTensionStrut2NoBasePlate(connection, 1.67, results, load)
                        results.Pflange(ePflange_Tension_Strut2) = PbfTensionStrut2NoBasePlate(connection, 2.5, results, load)
                End Select
            End If

        End Sub

        ''' <summary>
        ''' This gives the flange tension force of an unturned strut. It takes four fibre stresses,
        ''' sums them, divides by 1.5 and multiplies by the projected flange thickness and Cz. With
        ''' no As clause, the function returns Object, which callers multiply into Double fields.
        ''' </summary>
        Public Function PbfTensionStrut1NoBasePlate(ByRef connection As SteelConnection.ConnectionInput, ByVal pd As Double, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)
            Dim Mx = 12 * load.MomentX
            Dim My = 12 * load.MomentY
            Dim beta As Double
            Dim strutIx As Double = results.StrutIefX
            Dim strutIz As Double = results.StrutIefZ
            Dim zStrutCx As Double = results.StrutCx
            Dim zStrutCz As Double = results.StrutCz
            beta = -connection.HasWebStiffener * connection.PlateGap * PI / 180
            ' This is the fibre at the inner face of the flange: Cx less one projected flange
            ' thickness. With Cx 11.11 and tf 0.5 at 0 degrees it gives 10.61.
            Dim zmax = results.StrutCx - connection.SecondaryBeam.tf / Cos(beta)
            ' The divisions are on Doubles, so a zero StrutAef or inertia yields Infinity or NaN
            ' rather than an exception. pd weights only the minor-axis moment term.
            Dim ft1 As Double = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCx / strutIx - pd * Abs(My) * zStrutCz / strutIz
            Dim ft2 As Double = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCx / strutIx
            Dim ft3 As Double = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx
            Dim ft4 As Double = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx - pd * Abs(My) * zStrutCz / strutIz

            ' For an unslotted strut the axial share is removed from the fibre stresses and added
            ' back once, as P/1.5, after the sum.
            If connection.IsSlotted = False Then
                ft1 = -Abs(Mx) * zStrutCx / strutIx - pd * Abs(My) * zStrutCz / strutIz
                ft2 = -Abs(Mx) * zStrutCx / strutIx
                ft3 = -Abs(Mx) * zmax / strutIx
                ft4 = -Abs(Mx) * zmax / strutIx - pd * Abs(My) * zStrutCz / strutIz
            End If

            ' Worked case: P/A 10, Mx terms 5 at Cx and 4 at zmax, pd·My term 2. This gives 3 + 5
            ' + 6 + 4 = 18; 18/1.5 = 12; times tf 0.5 gives 6; times Cz 6.667 gives 40.
            Dim sumft As Double = (ft1 + ft2 + ft3 + ft4) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta)) * zStrutCz

            If connection.IsSlotted = False Then
                sumft = load.AxialForce / 1.5 + sumft
            End If

            Return sumft
        End Function

        ''' <summary>
        ''' This mirrors the tension routine with the bending terms added, so every fibre stress
        ''' here is at least the matching tension one.
        ''' </summary>
        Public Function PbfCompressionStrut1NoBasePlate(ByRef connection As SteelConnection.ConnectionInput, ByVal pd As Double, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)
            Dim Mx = 12 * load.MomentX
            Dim My = 12 * load.MomentY
            Dim beta As Double
            Dim strutIx As Double = results.StrutIefX
            Dim strutIz As Double = results.StrutIefZ
            Dim zStrutCx As Double = results.StrutCx
            Dim zStrutCz As Double = results.StrutCz
            beta = -connection.HasWebStiffener * connection.PlateGap * PI / 180
            Dim gamma As Double = -connection.HasFlangeStiffener * connection.PlateOffset * PI / 180
            Dim zmax = results.StrutCx - connection.SecondaryBeam.tf / Cos(beta)

            ' For the same inputs as the tension example, these give 17, 15, 14 and 16. The sum of
            ' 62 becomes 62/1.5·0.5·6.667 ≈ 137.8.
            Dim fc1 As Double = load.AxialForce / results.StrutAef + Abs(Mx) * zStrutCx / strutIx + pd * Abs(My) * zStrutCz / strutIz
            Dim fc2 As Double = load.AxialForce / results.StrutAef + Abs(Mx) * zStrutCx / strutIx
            Dim fc3 As Double = load.AxialForce / results.StrutAef + Abs(Mx) * zmax / strutIx
            Dim fc4 As Double = load.AxialForce / results.StrutAef + Abs(Mx) * zmax / strutIx + pd * Abs(My) * zStrutCz / strutIz

            If connection.IsSlotted = False Then
                fc1 = Abs(Mx) * zStrutCx / strutIx + pd * Abs(My) * zStrutCz / strutIz
                fc2 = Abs(Mx) * zStrutCx / strutIx
                fc3 = Abs(Mx) * zmax / strutIx
                fc4 = Abs(Mx) * zmax / strutIx + pd * Abs(My) * zStrutCz / strutIz
            End If

            Dim summerFc As Double = (fc1 + fc2 + fc3 + fc4) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta)) * zStrutCz

            If connection.IsSlotted = False Then
                summerFc = summerFc + load.AxialForce / 1.5
            End If

            Return summerFc
        End Function

        ''' <summary>
        ''' This is the turned-section tension routine. The moments trade roles (Mx takes MomentY),
        ''' and so do the inertias (strutIx takes StrutIefZ), to match the crosswise storage in
        ''' CalculateEffectiveStrutI. Which branch applies depends on zmax against Beam.bf/0.9. With
        ''' D 10, tf 0.5, no angle and Beam.bf 12, zmax is 10.61 against 13.33, so the first branch
        ''' runs.
        ''' </summary>
        Public Function PbfTensionStrut2NoBasePlate(ByRef connection As SteelConnection.ConnectionInput, ByVal pd As Double, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)
            Dim Mx = 12 * load.MomentY
            Dim My = 12 * load.MomentX
            Dim beta As Double
            Dim strutIx As Double = results.StrutIefZ
            Dim strutIz As Double = results.StrutIefX
            Dim zStrutCz As Double = results.StrutCz
            Dim zStrutCx As Double = results.StrutCx
            beta = -connection.HasWebStiffener * connection.PlateGap * PI / 180
            Dim gamma As Double = -connection.HasFlangeStiffener * connection.PlateOffset * PI / 180
            Dim zmax = (connection.SecondaryBeam.D / 0.9 - connection.SecondaryBeam.tf) / Cos(beta)

            Dim ft1 As Double
            Dim ft2 As Double
            Dim ft3 As Double
            Dim ft4 As Double
            Dim ft_a As Double

            If zmax < connection.Beam.bf / 0.9 Then
                ft1 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx - pd * Abs(My) * zStrutCx / strutIz
                ft2 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx
                ft3 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx
                ft4 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx - pd * Abs(My) * zStrutCx / strutIz

                ' The first estimate applies 0.9/1.5 to the stress sum, then multiplies by the
                ' projected flange thickness and one third of the projected flange width.
                ft_a = 0.9 * (ft1 + ft2 + ft3 + ft4) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta)) * (connection.SecondaryBeam.bf / Cos(gamma) / 3)

                ' The minor-axis terms enter with opposite signs in ft1/ft2 and ft3/ft4, so they
                ' cancel in the sum. The flange part of ft_b depends only on the axial and Mx
                ' terms, and pd plays no part in it.
                ft1 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx - Abs(My) * (zStrutCx / 1.75) / strutIz
                ft2 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx + Abs(My) * (zStrutCx / 1.75) / strutIz
                ft3 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx - Abs(My) * (zStrutCx / 1.75) / strutIz
                ft4 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx + Abs(My) * (zStrutCx / 1.75) / strutIz
                Dim ft_b As Double = (ft1 + ft2 + ft3 + ft4) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta)) * (connection.SecondaryBeam.bf / Cos(gamma) / 3)

                ft1 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx
                ft2 = load.AxialForce / results.StrutAef
                ' The web adds the average of the stress at zmax and the axial-only stress. It is
                ' divided by 0.9 and spread over zmax times the projected web thickness.
                ft_b = ft_b + (ft1 + ft2) / 0.9 * zmax * (connection.SecondaryBeam.tw / Cos(gamma))

                ' The smaller of the two estimates is kept as the result.
                ft_a = Min(ft_a, ft_b)
            End If

            If zmax >= connection.Beam.bf / 0.9 Then
                ' In this branch the inner fibre is fixed at 0.9·2.5 = 2.25 whatever the beam
                ' sizes are, and the result omits the one-third width factor used above.
                zmax = 0.9 * 2.5
                ft1 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx - pd * Abs(My) * zStrutCx / strutIz
                ft2 = load.AxialForce / results.StrutAef - Abs(Mx) * zStrutCz / strutIx
                ft3 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx
                ft4 = load.AxialForce / results.StrutAef - Abs(Mx) * zmax / strutIx - pd * Abs(My) * zStrutCx / strutIz
                ft_a = 0.9 * (ft1 + ft2 + ft3 + ft4) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta))
            End If
            Return ft_a
        End Function

        ''' <summary>
        ''' The compression routine for the turned section. Here zStrutCx holds StrutCz and zStrutCz
        ''' holds StrutCx, while the inertias keep their stored names, unlike in the tension
        ''' routine.
        ''' </summary>
        Public Function PbfCompressionStrut2NoBasePlate(ByRef connection As SteelConnection.ConnectionInput, ByVal pd As Double, ByRef results As SteelConnection.ConnectionResults, ByRef load As BeamLoadFunctions.BeamLoad)
            Dim Mx = 12 * load.MomentY
            Dim My = 12 * load.MomentX
            Dim beta As Double
            Dim strutIx As Double = results.StrutIefX
            Dim strutIz As Double = results.StrutIefZ
            Dim zStrutCx As Double = results.StrutCz
            Dim zStrutCz As Double = results.StrutCx
            beta = -connection.HasWebStiffener * connection.PlateGap * PI / 180
            Dim gamma As Double = -connection.HasFlangeStiffener * connection.PlateOffset * PI / 180
            Dim zmax = (connection.SecondaryBeam.D / 0.9 - connection.SecondaryBeam.tf) / Cos(beta)
            Dim fc11 As Double
            Dim fc22 As Double
            Dim fc33 As Double
            Dim fc44 As Double
            Dim fc_a As Double

            If zmax < connection.Beam.bf / 0.9 Then
                fc11 = load.AxialForce / results.StrutAef + Abs(Mx) * zStrutCx / strutIx + pd * Abs(My) * zStrutCz / strutIz
                ' The two middle fibres carry the axial stress only. With P/A 10, Mx term 5, Mx at
                ' zmax 4 and pd·My term 2, the sum is 17 + 10 + 10 + 16 = 53 before scaling.
                fc22 = load.AxialForce / results.StrutAef
                fc33 = load.AxialForce / results.StrutAef
                fc44 = load.AxialForce / results.StrutAef + Abs(Mx) * zmax / strutIx + pd * Abs(My) * zStrutCz / strutIz
                fc_a = (fc11 + fc22 + fc33 + fc44) / 1.5 * (connection.SecondaryBeam.tf / Cos(beta)) * zStrutCz
            End If
            ' In this branch the result is the constant 2.25, independent of the load and the
            ' section.
            If zmax >= connection.Beam.bf / 0.9 Then
                fc_a = 0.9 * 2.5
            End If

            Return fc_a
        End Function

        ''' <summary>
        ''' This sets the strut weld's Fexx from the designation, derives Ftnw by the fixed ratio
        ''' 0.6·105.2/70.3 ≈ 0.898, and then copies both values to the main weld. Fnw is assigned
        ''' twice in each case, and the second assignment is the one kept.
        ''' </summary>
        Sub WeldStrength(ByRef connection As SteelConnection.ConnectionInput, ByRef results As SteelConnection.ConnectionResults)
            Select Case connection.WeldDesignation
                Case 0
                    results.WeldStrengthStrut.Fexx = 70 * 43.63273
                    results.WeldStrengthStrut.Ftnw = results.WeldStrengthStrut.Fexx * (0.6 * 105.2) / 70.3
                    results.WeldStrength.Fnw = 0.6 * 275.6 * 6.4516
                    ' Fnw ends at 70·43.63273 for designation 0, the same value as Fexx.
                    results.WeldStrength.Fnw = 70 * 43.63273

                Case eWeldType.E6013
                    results.WeldStrengthStrut.Fexx = 47 * 43.63273
                    results.WeldStrengthStrut.Ftnw = results.WeldStrengthStrut.Fexx * (0.6 * 105.2) / 70.3
                    results.WeldStrength.Fnw = 0.3 * 58.5 * 6.4516
                    ' Fnw ends at 60·43.63273 here, while Fexx uses 47·43.63273.
                    results.WeldStrength.Fnw = 60 * 43.63273

            End Select

            ' The copy must follow the Select so that the main weld takes the values just chosen.
            ' For an unmatched designation it copies whatever the strut weld already held.
            results.WeldStrength.Fexx = results.WeldStrengthStrut.Fexx
            results.WeldStrength.Ftnw = results.WeldStrengthStrut.Ftnw

        End Sub
    End Class
    ' Places in StiffenerResults.Pflange of the flange forces per strut, numbered in the order the design routine fills them.
    Public Const ePflange_Compression_Strut1 As Integer = 0, ePflange_Compression_Strut2 As Integer = 1, ePflange_Tension_Strut1 As Integer = 2, ePflange_Tension_Strut2 As Integer = 3
End Module
