' Runs the stiffener and connection checks for a beam connection in two parallel flows, DesignASD
' and DesignLRFD, alongside a standalone combined weld stress calculation. Each flow runs its
' end-plate design first. It then designs double web angles when IsCustomized is True or runs
' WeldCheck when it is False, calls the K1 equation builders in a fixed order and appends their
' StiffenerEquation results to IandCSHW.STIFFEQ, and finally passes the flange forces to the
' matching stiffener design routine. The builders read geometry and material from the
' ConnectionInput and read whatever Pbf, PbfTension, Pflange and Nbear IandCSHW holds after the
' end-plate step. Each builder sets ResistanceProvided for the case it evaluates, marks with -1
' the StiffenersRequired of equations its branches skip, and reports a stiffener force as demand
' minus resistance when demand exceeds it.
Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Builds one combined weld stress by adding three parts: moment terms divided by the weld
        ''' moduli Sxwelds and Sywelds, an axial term divided by the weld area WeldsLength * t, and
        ''' a resultant shear term over that same area. SectionIndex decides which moment pairs with
        ''' which modulus. If SectionIndex matches neither case, f1 keeps its Double default of 0
        ''' and only shear is returned. The Double result comes back boxed as Object. A zero
        ''' WeldsLength or t gives an infinite or NaN value rather than an exception.
        ''' </summary>
        Public Function StressInWelds(ByVal t As Double, ByRef IandCSHW As SteelConnection.ConnectionResults, ByRef Forces As BeamLoadFunctions.BeamLoad, ByRef BeamPlate As SteelConnection.ConnectionInput) As Object
            Dim f1 As Double
            Select Case BeamPlate.SectionIndex
                Case BinaryResources.GetInt(0)
                    ' At or above the GetDouble(8) threshold the signed axial stress is subtracted
                    ' from the bending sum; below it the axial stress is added as an absolute
                    ' value.
                    If Forces.AxialForce >= BinaryResources.GetDouble(8) Then
                        f1 = (Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds - Forces.AxialForce / (IandCSHW.WeldsLength * t))
                    Else
                        f1 = (Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds + Math.Abs(Forces.AxialForce / (IandCSHW.WeldsLength * t)))
                    End If
                    ' Math.Max stops f1 from falling below the pure bending sum, so axial force
                    ' can raise the stress but never lower it; a bending sum of 20 with an axial
                    ' term of 5 gives 15 in the subtracting branch, which Max lifts back to 20.
                    f1 = Math.Max((Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds), f1)

                ' Same computation as the case above, except MomentY is divided by Sxwelds and
                ' MomentX by Sywelds, swapping the moment each weld modulus carries.
                Case BinaryResources.GetInt(3)
                    If Forces.AxialForce >= BinaryResources.GetDouble(8) Then
                        f1 = (Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds - Forces.AxialForce / (IandCSHW.WeldsLength * t))
                    Else
                        f1 = (Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds + Math.Abs(Forces.AxialForce / (IandCSHW.WeldsLength * t)))
                    End If
                    f1 = Math.Max((Math.Abs(Forces.MomentY * BinaryResources.GetDouble(95)) / IandCSHW.Sxwelds + Math.Abs(Forces.MomentX * BinaryResources.GetDouble(95)) / IandCSHW.Sywelds), f1)
            End Select
            ' The shear term combines ShearX and ShearY through the exponents at indices 11 and
            ' 17, divides by the weld area, and is added to whichever bending-axial value the
            ' Select produced.
            f1 = f1 + ((Forces.ShearX ^ BinaryResources.GetDouble(11) + Forces.ShearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)) / (IandCSHW.WeldsLength * t)
            Return f1
        End Function

        ''' <summary>
        ''' Order matters: end-plate design first, then angle design or weld check, then the K1
        ''' equations in numbering order; ASDStiffenerDesign runs only once STIFFEQ holds all of
        ''' them.
        ''' </summary>
        Public Sub DesignASD(ByRef ConnectionFromangles As SteelConnection.ConnectionInput, ByRef IandCSHW As SteelConnection.ConnectionResults, ByRef Forces As BeamLoadFunctions.BeamLoad)
            ' RES is emptied at the start of each ASD run so it holds only this run's entries;
            ' STIFFEQ is not cleared here, so each call appends to what it already holds.
            IandCSHW.RES.Clear()
            ASDEndPlateDesign(ConnectionFromangles, IandCSHW, Forces)
            ' IsCustomized is tested twice: when True, double web angles are designed from the
            ' connection input; when False, WeldCheck runs against the results and forces instead.
            If ConnectionFromangles.IsCustomized Then
                DesignDoubleWebAngles(ConnectionFromangles)
            End If

            If Not ConnectionFromangles.IsCustomized Then
                WeldCheck(ConnectionFromangles, IandCSHW, Forces)
            End If
            ' K1_1 is the only ASD equation given Pbf and PbfTension directly; the builders after
            ' it receive the compressive total Pflange(GetInt(0)) + Pflange(GetInt(3)) and the
            ' tensile total Pflange(GetInt(2)) + Pflange(GetInt(15)).
            IandCSHW.STIFFEQ.Add(ASDEquationK1_1(IandCSHW.Pbf, IandCSHW.PbfTension, ConnectionFromangles, IandCSHW))
            IandCSHW.STIFFEQ.AddRange(ASDEquationK1_2_3(ConnectionFromangles, IandCSHW.Pflange(BinaryResources.GetInt(0)) + IandCSHW.Pflange(BinaryResources.GetInt(3)), IandCSHW.Pflange(BinaryResources.GetInt(2)) + IandCSHW.Pflange(BinaryResources.GetInt(15)), IandCSHW))
            IandCSHW.STIFFEQ.AddRange(ASDEquationK1_4_5(ConnectionFromangles, IandCSHW.Pflange(BinaryResources.GetInt(0)) + IandCSHW.Pflange(BinaryResources.GetInt(3)), IandCSHW.Pflange(BinaryResources.GetInt(2)) + IandCSHW.Pflange(BinaryResources.GetInt(15)), IandCSHW))
            IandCSHW.STIFFEQ.AddRange(ASDEquationK1_6_7(ConnectionFromangles, IandCSHW.Pflange(BinaryResources.GetInt(0)) + IandCSHW.Pflange(BinaryResources.GetInt(3)), IandCSHW.Pflange(BinaryResources.GetInt(2)) + IandCSHW.Pflange(BinaryResources.GetInt(15)), IandCSHW))

            ' K1_8 gets the same two totals multiplied by Tolerance, so only its demand scales
            ' with that factor.
            IandCSHW.STIFFEQ.Add(ASDEquationK1_8(ConnectionFromangles, ConnectionFromangles.Tolerance * (IandCSHW.Pflange(BinaryResources.GetInt(0)) + IandCSHW.Pflange(BinaryResources.GetInt(3))), ConnectionFromangles.Tolerance * (IandCSHW.Pflange(BinaryResources.GetInt(2)) + IandCSHW.Pflange(BinaryResources.GetInt(15)))))
            ' K1_9 also receives Forces, which it passes on to WebShear.
            IandCSHW.STIFFEQ.Add(ASDEquationK1_9(ConnectionFromangles, IandCSHW.Pflange(BinaryResources.GetInt(0)) + IandCSHW.Pflange(BinaryResources.GetInt(3)), IandCSHW.Pflange(BinaryResources.GetInt(2)) + IandCSHW.Pflange(BinaryResources.GetInt(15)), IandCSHW, Forces))

            ' Stiffener design receives Pbf, PbfTension and Tolerance and runs after every
            ' equation has been added.
            ASDStiffenerDesign(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, ConnectionFromangles.Tolerance, IandCSHW)

        End Sub

        ''' <summary>
        ''' Checks flange demand against the beam flange thickness tf. The status starts at
        ''' GetInt(1) and both stiffener forces start at the GetDouble(8) constant, so only a
        ''' failing check changes them.
        ''' </summary>
        Public Function ASDEquationK1_1(ByVal Pbf As Double, ByVal Pbftension As Double, ByRef BeamPlate As SteelConnection.ConnectionInput, ByRef IandCSHW As SteelConnection.ConnectionResults) As SteelConnection.StiffenerEquation
            Dim ASDequation1 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(0))
            Dim FnT As Double
            ASDequation1.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation1.StiffenerForceReqT = BinaryResources.GetDouble(8)
            ASDequation1.StiffenerForceReqC = BinaryResources.GetDouble(8)
            ASDequation1.EquationName = TextDecoder.Decode("", 63042)

            ' At or above the threshold the check is marked -1, and neither resistance nor force
            ' is computed.
            If Pbftension >= BinaryResources.GetDouble(8) Then
                ASDequation1.StiffenersRequired = -1
            Else
                ' Reads IandCSHW.PbfTension rather than the Pbftension parameter; from DesignASD
                ' both hold the same value. FnT is compared with the actual tf on the next test.
                FnT = BinaryResources.GetDouble(22) * (Math.Abs(IandCSHW.PbfTension) / BeamPlate.Beam.Fy) ^ BinaryResources.GetDouble(17)
                ASDequation1.ResistanceProvided = FnT
                If FnT > BeamPlate.Beam.tf Then
                    ASDequation1.StiffenersRequired = BinaryResources.GetInt(0)
                    ' FnT is reused as a force: tf over the index-22 constant, raised to an
                    ' exponent, times Fy. The stiffener takes what is left of |Pbf|, so |Pbf| 80
                    ' against 55 requires 25. Only the tension force is set.
                    FnT = (BeamPlate.Beam.tf / BinaryResources.GetDouble(22)) ^ BinaryResources.GetDouble(11) * BeamPlate.Beam.Fy
                    ASDequation1.StiffenerForceReqT = Math.Abs(Pbf) - FnT
                End If
            End If
            Return ASDequation1
        End Function

        ''' <summary>
        ''' Two alternative equations, 2 and 3. Exactly one is evaluated and the other is marked -1.
        ''' Both start with the GetInt(1) status and both forces at the GetDouble(8) constant.
        ''' </summary>
        Public Function ASDEquationK1_2_3(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomptotal As Double, ByVal pflangetensiontotal As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            'beam web local yeilding
            Dim ASDequation2 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(3))
            Dim ASDequation3 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(2))
            Dim compforce As Double
            ASDequation2.Equation = TextDecoder.Decode("", 63703)
            ASDequation3.Equation = TextDecoder.Decode("", 58697)

            ASDequation2.StiffenerForceReqT = BinaryResources.GetDouble(8)
            ASDequation2.StiffenerForceReqC = BinaryResources.GetDouble(8)
            ASDequation3.StiffenerForceReqT = BinaryResources.GetDouble(8)
            ASDequation3.StiffenerForceReqC = BinaryResources.GetDouble(8)
            ASDequation2.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation3.StiffenersRequired = BinaryResources.GetInt(1)
            ' Equation 3 is chosen for PlateEdgeMode GetInt(0), or for GetInt(2) when SpanLength
            ' is no more than beam D plus SecondaryBeam.D (section GetInt(0)) or SecondaryBeam.bf
            ' (section GetInt(3)) over the index-11 constant. Any other section adds 0. Mode
            ' GetInt(3), other modes and longer spans take equation 2.
            If BeamPlate.PlateEdgeMode <> BinaryResources.GetInt(3) AndAlso (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(0) OrElse (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso BeamPlate.SpanLength <= BeamPlate.Beam.D + If((BeamPlate.SectionIndex = BinaryResources.GetInt(0)), BeamPlate.SecondaryBeam.D / BinaryResources.GetDouble(11), (If((BeamPlate.SectionIndex = BinaryResources.GetInt(3)), BeamPlate.SecondaryBeam.bf / BinaryResources.GetDouble(11), 0))))) Then
                ' Stress is the larger magnitude of the two totals over tw * (Nbear + a multiple
                ' of k); a compressive total of 120 with a tensile total of -50 gives a demand of
                ' 120. The k multiple is index 101 here and index 60 in the other branch.
                compforce = Math.Max(Math.Abs(pflangecomptotal), Math.Abs(pflangetensiontotal)) / (BeamPlate.Beam.tw * (IandCSHW.Nbear + BinaryResources.GetDouble(101) * BeamPlate.Beam.k))
                ASDequation3.ResistanceProvided = compforce
                If compforce > BinaryResources.GetDouble(199) * BeamPlate.Beam.Fy Then
                    ASDequation3.StiffenersRequired = BinaryResources.GetInt(0)
                    ' bearingforce is the same allowable stress times the same area, turning the
                    ' stress check into a force, so each stiffener force is a total's magnitude
                    ' minus bearingforce.
                    Dim bearingforce As Double = BinaryResources.GetDouble(199) * BeamPlate.Beam.Fy * BeamPlate.Beam.tw * (IandCSHW.Nbear + BinaryResources.GetDouble(101) * BeamPlate.Beam.k)
                    ' Tension excess counts only when the tensile total is below the GetDouble(8)
                    ' constant, and compression only when the compressive total is above it; a
                    ' tensile total of -150 against bearingforce 100 gives a tension force of 50.
                    If pflangetensiontotal < BinaryResources.GetDouble(8) And Math.Abs(pflangetensiontotal) > bearingforce Then
                        ASDequation3.StiffenerForceReqT = Math.Abs(pflangetensiontotal) - bearingforce
                    End If
                    If pflangecomptotal > BinaryResources.GetDouble(8) And Math.Abs(pflangecomptotal) > bearingforce Then
                        ASDequation3.StiffenerForceReqC = Math.Abs(pflangecomptotal) - bearingforce
                    End If
                End If

                ASDequation2.StiffenersRequired = -1
            Else
                ' Same calculation as the branch above with the index-60 multiple of k, filling
                ' equation 2.
                compforce = Math.Max(Math.Abs(pflangecomptotal), Math.Abs(pflangetensiontotal)) / (BeamPlate.Beam.tw * (IandCSHW.Nbear + BinaryResources.GetDouble(60) * BeamPlate.Beam.k))
                ASDequation2.ResistanceProvided = compforce
                If compforce > BinaryResources.GetDouble(199) * BeamPlate.Beam.Fy Then
                    ASDequation2.StiffenersRequired = BinaryResources.GetInt(0)
                    Dim bearingforce As Double = BinaryResources.GetDouble(199) * BeamPlate.Beam.Fy * BeamPlate.Beam.tw * (IandCSHW.Nbear + BinaryResources.GetDouble(60) * BeamPlate.Beam.k)
                    If pflangetensiontotal < BinaryResources.GetDouble(8) And Math.Abs(pflangetensiontotal) > bearingforce Then
                        ASDequation2.StiffenerForceReqT = Math.Abs(pflangetensiontotal) - bearingforce
                    End If
                    If pflangecomptotal > BinaryResources.GetDouble(8) And Math.Abs(pflangecomptotal) > bearingforce Then
                        ASDequation2.StiffenerForceReqC = Math.Abs(pflangecomptotal) - bearingforce
                    End If
                End If
                ASDequation3.StiffenersRequired = -1
            End If

            Return {ASDequation2, ASDequation3}.ToList
        End Function

        ''' <summary>
        ''' Two equations, 4 and 5, both for compression only: a compressive total below the
        ''' GetDouble(8) constant marks both -1. Only the compressive stiffener force is ever set
        ''' here.
        ''' </summary>
        Public Function ASDEquationK1_4_5(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomptotal As Double, ByVal pflangetensiontotal As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            'web Local Crippling
            Dim ASDequation4 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(15))
            Dim ASDequation5 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(16))
            Dim Rn_w As Double
            ASDequation4.Equation = TextDecoder.Decode("", 63694)
            ASDequation5.Equation = TextDecoder.Decode("", 59854)
            ASDequation4.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation5.StiffenersRequired = BinaryResources.GetInt(1)
            If pflangecomptotal < BinaryResources.GetDouble(8) Then
                ASDequation4.StiffenersRequired = -1
                ASDequation5.StiffenersRequired = -1
            Else
                ' This test is the inverse of the one in K1_2_3, but its span limit uses beam D
                ' over the index-11 constant rather than the full depth. Equation 4 covers mode
                ' GetInt(3), modes other than GetInt(0) and GetInt(2), and mode GetInt(2) with the
                ' longer span.
                If BeamPlate.PlateEdgeMode = BinaryResources.GetInt(3) OrElse Not (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(0) OrElse (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso BeamPlate.SpanLength <= BeamPlate.Beam.D / BinaryResources.GetDouble(11) + (If((BeamPlate.SectionIndex = BinaryResources.GetInt(0)), BeamPlate.SecondaryBeam.D / BinaryResources.GetDouble(11), (If((BeamPlate.SectionIndex = BinaryResources.GetInt(3)), BeamPlate.SecondaryBeam.bf / BinaryResources.GetDouble(11), 0)))))) Then
                    ' Resistance depends on tw, the ratio Nbear/D, the ratio tw/tf and Fy*tf/tw.
                    ' The two branches differ only in the leading coefficient: index 896 here, 880
                    ' below.
                    Rn_w = BinaryResources.GetDouble(896) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (IandCSHW.Nbear / BeamPlate.Beam.D) * (BeamPlate.Beam.tw / BeamPlate.Beam.tf) ^ BinaryResources.GetDouble(83)) * (BeamPlate.Beam.Fy * BeamPlate.Beam.tf / BeamPlate.Beam.tw) ^ BinaryResources.GetDouble(17)
                    ASDequation4.ResistanceProvided = Rn_w
                    If pflangecomptotal > Rn_w Then
                        ASDequation4.StiffenersRequired = BinaryResources.GetInt(0)
                        ' Excess compression goes to the stiffener; a compressive total of 120
                        ' against Rn_w 90 needs 30.
                        ASDequation4.StiffenerForceReqC = pflangecomptotal - Rn_w
                    End If
                    ASDequation5.StiffenersRequired = -1
                Else
                    Rn_w = BinaryResources.GetDouble(880) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (IandCSHW.Nbear / BeamPlate.Beam.D) * (BeamPlate.Beam.tw / BeamPlate.Beam.tf) ^ BinaryResources.GetDouble(83)) * (BeamPlate.Beam.Fy * BeamPlate.Beam.tf / BeamPlate.Beam.tw) ^ BinaryResources.GetDouble(17)
                    ASDequation5.ResistanceProvided = Rn_w
                    If pflangecomptotal > Rn_w Then
                        ASDequation5.StiffenersRequired = BinaryResources.GetInt(0)
                        ASDequation5.StiffenerForceReqC = pflangecomptotal - Rn_w
                    End If
                    ASDequation4.StiffenersRequired = -1
                End If
            End If

            Return {ASDequation4, ASDequation5}.ToList
        End Function

        ''' <summary>
        ''' Equations 6 and 7 are selected by IsSymmetric and by the ratio hortio. Both start with
        ''' the GetInt(1) status and both forces at the GetDouble(8) constant.
        ''' </summary>
        Public Function ASDEquationK1_6_7(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomp As Double, ByVal pflangetens As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            Dim ASDequation6 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(17))
            Dim ASDequation7 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(18))
            Dim hortio As Double, Rn_w As Double, Pbf As Double
            ASDequation6.Equation = TextDecoder.Decode("", 60963)
            ASDequation7.Equation = TextDecoder.Decode("", 61179)
            ASDequation6.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation7.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation6.StiffenerForceReqT = BinaryResources.GetDouble(8)
            ASDequation6.StiffenerForceReqC = BinaryResources.GetDouble(8)
            ASDequation7.StiffenerForceReqT = BinaryResources.GetDouble(8)
            ASDequation7.StiffenerForceReqC = BinaryResources.GetDouble(8)
            ' Takes the signed larger of the two inputs, so -30 and 20 give 20. Below the
            ' threshold both equations are marked -1.
            Pbf = Math.Max(pflangecomp, pflangetens)
            If Pbf < BinaryResources.GetDouble(8) Then
                ASDequation6.StiffenersRequired = -1
                ASDequation7.StiffenersRequired = -1
            Else
                ' hortio scales T/tw by BeamPlate.Tension times the index-95 constant over bf. A
                ' zero bf or tw makes it infinite or NaN without an exception.
                hortio = BeamPlate.Beam.T / BeamPlate.Beam.tw * (BeamPlate.Tension * BinaryResources.GetDouble(95) / BeamPlate.Beam.bf)
                ' Equation 6 needs IsSymmetric and hortio above the index-890 limit. Because the
                ' test is written as Not (hortio <= limit), a NaN hortio also passes it.
                If BeamPlate.IsSymmetric And If(Not (hortio <= BinaryResources.GetDouble(890)), 1, 0) = BinaryResources.GetInt(1) Then
                    'plastic
                    Rn_w = BinaryResources.GetDouble(3065) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(43) / BeamPlate.Beam.T * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * (BeamPlate.Beam.T / BeamPlate.Beam.tw / (BeamPlate.Tension * BinaryResources.GetDouble(95) / BeamPlate.Beam.bf)) ^ BinaryResources.GetDouble(43))
                    ASDequation6.ResistanceProvided = Rn_w
                    If Rn_w < Pbf Then
                        ASDequation6.StiffenersRequired = BinaryResources.GetInt(0)
                        ASDequation6.StiffenerForceReqC = Pbf - Rn_w
                    End If
                    ASDequation7.StiffenersRequired = -1
                Else
                    ' Otherwise equation 7 applies only when the section is symmetric and hortio
                    ' is below the index-475 limit; every other case marks both equations -1
                    ' without computing a resistance.
                    If Not (If(BeamPlate.IsSymmetric, 1, 0) = BinaryResources.GetInt(1) And hortio < BinaryResources.GetDouble(475)) Then
                        ASDequation6.StiffenersRequired = -1
                        ASDequation7.StiffenersRequired = -1
                    Else
                        'slender
                        Rn_w = BinaryResources.GetDouble(3065) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(43) / BeamPlate.Beam.T * (BinaryResources.GetDouble(22) * (BeamPlate.Beam.T / BeamPlate.Beam.tw / (BeamPlate.Tension * BinaryResources.GetDouble(95) / BeamPlate.Beam.bf)) ^ BinaryResources.GetDouble(43))
                        ASDequation7.ResistanceProvided = Rn_w
                        If Rn_w < Pbf Then
                            ASDequation7.StiffenersRequired = BinaryResources.GetInt(0)
                            ASDequation7.StiffenerForceReqC = Pbf - Rn_w
                        End If
                        ASDequation6.StiffenersRequired = -1
                    End If
                End If
            End If

            Return {ASDequation6, ASDequation7}.ToList
        End Function

        ''' <summary>
        ''' From DesignASD this receives Tolerance-scaled totals and takes their signed larger value
        ''' as demand. At or below the threshold the check is marked -1.
        ''' </summary>
        Public Function ASDEquationK1_8(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomp As Double, ByVal pflangetens As Double) As SteelConnection.StiffenerEquation
            Dim ASDequation8 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(19))
            Dim Rn_w As Double
            Dim deltaTotArm As Double = Math.Max(pflangecomp, pflangetens)
            ASDequation8.StiffenersRequired = BinaryResources.GetInt(1)
            ASDequation8.Equation = TextDecoder.Decode("", 62742)

            If deltaTotArm <= BinaryResources.GetDouble(8) Then
                ASDequation8.StiffenersRequired = -1
            Else
                ' Rn_w divides by the demand, so it is a limit that shrinks as demand grows; it is
                ' compared with the beam's T.
                Rn_w = BinaryResources.GetDouble(3066) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(43) * BeamPlate.Beam.Fy ^ BinaryResources.GetDouble(17) / deltaTotArm
                ASDequation8.ResistanceProvided = Rn_w
                If BeamPlate.Beam.T > Rn_w Then
                    ASDequation8.StiffenersRequired = BinaryResources.GetInt(0)
                    ' The force uses the same expression with T as the divisor in place of the
                    ' demand, and that value is subtracted from the demand. Only the compression
                    ' force is set.
                    ASDequation8.StiffenerForceReqC = deltaTotArm - BinaryResources.GetDouble(3066) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(43) * BeamPlate.Beam.Fy ^ BinaryResources.GetDouble(17) / BeamPlate.Beam.T
                End If
            End If
            Return ASDequation8
        End Function

        ''' <summary>
        ''' Computes a web resistance Pn_f from axial compression and a yield area, then a stiffener
        ''' force from WebShear's demand in excess of Pn_f, divided by the cosine of an angle.
        ''' Equation text and ResistanceProvided are set on both the normal path and the exception
        ''' path.
        ''' </summary>
        Public Function ASDEquationK1_9(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomp As Double, ByVal pflangetens As Double, ByRef IandCSHW As SteelConnection.ConnectionResults, ByRef Forces As BeamLoadFunctions.BeamLoad) As SteelConnection.StiffenerEquation

            Dim ASDCCEquation As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(20))

            Dim compload As Double = Math.Abs(BeamPlate.Compression)
            Dim Phi As Double = BinaryResources.GetDouble(9)
            Dim Fy As Double = BeamPlate.Beam.Fy
            Dim D As Double = BeamPlate.Beam.D
            Dim tw As Double = BeamPlate.Beam.tw
            Dim bf As Double = BeamPlate.Beam.bf
            Dim Pn_f As Double 'yield
            Dim tf As Double = BeamPlate.Beam.tf
            Dim loadforyield As Double
            ' An area built from the bf*tf term and the web strip (D less the tf multiple) times
            ' tw; a result that is not positive is replaced by the index-480 constant so RyFyAG
            ' can serve as a divisor.
            loadforyield = BinaryResources.GetDouble(11) * BeamPlate.Beam.bf * BeamPlate.Beam.tf + (BeamPlate.Beam.D - BinaryResources.GetDouble(11) * BeamPlate.Beam.tf) * BeamPlate.Beam.tw
            If loadforyield <= BinaryResources.GetDouble(8) Then
                loadforyield = BinaryResources.GetDouble(480)
            End If

            Dim RyFyAG As Double = Fy * loadforyield
            Dim eqtext As String
            Dim angle As Double

            Dim Lchk As Double
            Try
                ' Lchk stays 0 unless IsCustomized, IsRigid and IsDetailed are all True. Inside
                ' each Cos call the Boolean comparison enters the product as 0 when False and -1
                ' when True; cosine is even, so dividing by Cos changes the length only when the
                ' comparison is True.
                If If(BeamPlate.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And If(BeamPlate.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(BeamPlate.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case BeamPlate.SectionIndex
                        Case BinaryResources.GetInt(0)

                            Lchk = BeamPlate.SecondaryBeam.D / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1))))

                        Case BinaryResources.GetInt(3)

                            Lchk = BinaryResources.GetDouble(431) * BeamPlate.SecondaryBeam.bf / Math.Cos(BeamPlate.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasFlangeStiffener < CBool(BinaryResources.GetInt(1))))

                            ' For section GetInt(3), Lchk switches to the SecondaryBeam.tw based
                            ' length when the clear secondary depth, adjusted by the same cosine,
                            ' exceeds the beam's bf.
                            If (BeamPlate.SecondaryBeam.D - BeamPlate.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1)))) > bf Then
                                Lchk = BeamPlate.SecondaryBeam.tw / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1))))
                            End If

                    End Select
                End If
                ' Uses the same three-flag test as the block above, so whenever it runs it
                ' overwrites that Lchk with column-based lengths.
                If BeamPlate.IsCustomized And If(BeamPlate.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(BeamPlate.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then

                    Select Case BeamPlate.SectionIndex

                        Case BinaryResources.GetInt(0)

                            Lchk = Math.Max(BeamPlate.ColumnFlange - IandCSHW.Nbear, BinaryResources.GetDouble(16))
                        Case BinaryResources.GetInt(3)

                            Lchk = BeamPlate.ColumnDepth * BinaryResources.GetDouble(11)

                    End Select
                End If

                ' Again the same test, so when all three flags are True this last block decides
                ' Lchk, including the added PlateMaterial.T. Otherwise Lchk stays 0 and the
                ' preloaded formula divides by zero, giving an infinite or NaN Pn_f instead of
                ' reaching the Catch.
                If If(BeamPlate.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And BeamPlate.IsRigid And If(BeamPlate.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then

                    Select Case BeamPlate.SectionIndex

                        Case BinaryResources.GetInt(0)

                            Lchk = BeamPlate.SecondaryBeam.D / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1))))

                        Case BinaryResources.GetInt(3)

                            Lchk = BinaryResources.GetDouble(431) * BeamPlate.SecondaryBeam.bf / Math.Cos(BeamPlate.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasFlangeStiffener < CBool(BinaryResources.GetInt(1))))

                            If (BeamPlate.SecondaryBeam.D - BeamPlate.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1)))) > bf Then
                                Lchk = BeamPlate.SecondaryBeam.tw / Math.Cos(BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * (BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1))))
                            End If

                    End Select
                    Lchk += BeamPlate.PlateMaterial.T
                End If

                ' Without preload, Pn_f is the web yield force index-22 * Fy * D * tw while
                ' compload is within the index-5 fraction of RyFyAG. Beyond that it is multiplied
                ' by (index-52 constant minus compload / RyFyAG).
                If Not BeamPlate.IsPreloaded Then
                    If compload <= BinaryResources.GetDouble(5) * RyFyAG Then
                        Pn_f = BinaryResources.GetDouble(22) * Fy * D * tw
                        eqtext = TextDecoder.Decode("", 59996)
                        ASDCCEquation.Equation = BinaryResources.GetInt(20)
                    Else
                        Pn_f = BinaryResources.GetDouble(22) * Fy * D * tw * (BinaryResources.GetDouble(52) - compload / RyFyAG)
                        eqtext = TextDecoder.Decode("", 63019)
                        ASDCCEquation.Equation = BinaryResources.GetInt(21)
                    End If

                End If
                ' With preload, the yield force is raised by the flange term bf * tf^exponent /
                ' (Lchk * D * tw). Above the index-17 fraction of RyFyAG it is further scaled by
                ' the index-1014 constant minus the index-51 constant times compload / RyFyAG.
                If BeamPlate.IsPreloaded Then
                    If compload <= BinaryResources.GetDouble(17) * RyFyAG Then
                        Pn_f = BinaryResources.GetDouble(22) * Fy * D * tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * bf * tf ^ BinaryResources.GetDouble(11) / (Lchk * D * tw))
                        eqtext = TextDecoder.Decode("", 61013)
                    Else
                        Pn_f = BinaryResources.GetDouble(22) * Fy * D * tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * bf * tf ^ BinaryResources.GetDouble(11) / (Lchk * D * tw))
                        Pn_f *= (BinaryResources.GetDouble(1014) - BinaryResources.GetDouble(51) * compload / RyFyAG)
                        eqtext = TextDecoder.Decode("", 61380)
                    End If
                End If

                ASDCCEquation.Equation = TextDecoder.Decode("", 59897) & eqtext

            Catch
                ' Any exception in the block above leaves Pn_f at the GetDouble(8) constant with
                ' its own equation text, and the shear excess below is then measured against that
                ' value.
                Pn_f = BinaryResources.GetDouble(8)
                eqtext = TextDecoder.Decode("", 60211)
            End Try
            ' Replaces whatever the Try block wrote to Equation, so the stored text is this prefix
            ' plus the eqtext from whichever branch or Catch ran.
            ASDCCEquation.Equation = TextDecoder.Decode("", 59767) & eqtext
            ' ResistanceProvided is Pn_f times Phi (index 9), while the stiffener force below uses
            ' Pn_f without Phi.
            ASDCCEquation.ResistanceProvided = Pn_f * Phi

            Dim shear As Double = WebShear(BeamPlate, BeamPlate.Vy, pflangecomp, pflangetens, Forces)
            Try
                ' The Catch covers exceptions from EffectiveDb; a zero beam D only gives an
                ' infinite ratio, for which Atan returns a finite angle.
                angle = Math.Atan(EffectiveDb(BeamPlate, IandCSHW) / BeamPlate.Beam.D)
            Catch
                angle = BinaryResources.GetDouble(231)
            End Try
            ' The shear excess over Pn_f is divided by Cos(angle) and floored at the GetDouble(8)
            ' constant; shear 150, Pn_f 100 and a cosine of 0.8 give 62.5. The compression force
            ' is given the same value.
            ASDCCEquation.StiffenerForceReqT = Math.Max(BinaryResources.GetDouble(8), ((shear - Pn_f) / Math.Cos(angle)))

            ASDCCEquation.StiffenerForceReqC = ASDCCEquation.StiffenerForceReqT
            Return ASDCCEquation
        End Function

        ''' <summary>
        ''' Same sequence as DesignASD with the LRFD routines, with these differences: RES is not
        ''' cleared, every equation receives Pbf and PbfTension directly instead of Pflange totals,
        ''' K1_8 gets no Tolerance scaling, and K1_9's list is added with AddRange.
        ''' </summary>
        Public Sub DesignLRFD(ByRef ConnectionFromangles As SteelConnection.ConnectionInput, ByRef IandCSHW As SteelConnection.ConnectionResults, ByRef Forces As BeamLoadFunctions.BeamLoad)
            ' The end-plate routine here takes an extra Boolean argument, CBool(GetInt(1)).
            LRFDEndPlateDesign(ConnectionFromangles, IandCSHW, Forces, CBool(BinaryResources.GetInt(1)))
            If ConnectionFromangles.IsCustomized Then
                DesignDoubleWebAngles(ConnectionFromangles)
            End If
            If Not ConnectionFromangles.IsCustomized Then
                WeldCheck(ConnectionFromangles, IandCSHW, Forces)
            End If
            IandCSHW.STIFFEQ.Add(LRFDEquationK1_1(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW))
            IandCSHW.STIFFEQ.AddRange(LRFDEquationK1_2_3(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW))
            IandCSHW.STIFFEQ.AddRange(LRFDEquationK1_4_5(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW))
            IandCSHW.STIFFEQ.AddRange(LRFDEquationK1_6_7(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW))

            IandCSHW.STIFFEQ.Add(LRFDEquationK1_8(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension))
            IandCSHW.STIFFEQ.AddRange(LRFDEquationK1_9(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW, Forces))

            LRFDSTiffenerDesign(ConnectionFromangles, IandCSHW.Pbf, IandCSHW.PbfTension, IandCSHW)

        End Sub

        ''' <summary>
        ''' Resistance is K1 * Camber * the index-1874 coefficient * tf^exponent * Fy, with K1
        ''' chosen from the plate edge mode and, for mode 2, from the clear span.
        ''' </summary>
        Public Function LRFDEquationK1_1(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal Pbf As Double, ByVal Pbftension As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As SteelConnection.StiffenerEquation
            Dim Camber As Double = BinaryResources.GetDouble(247)
            Dim K1 As Double
            Dim Lchk As Double
            Dim Pn As Double
            ' Pf is the smaller of the two forces, so 60 and -45 give -45. At or above the
            ' threshold the check is marked -1; otherwise |Pf| is the demand.
            Dim Pf As Double = Math.Min(Pbf, Pbftension)
            Dim LRFDequation1 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(0))
            ' Cases 0, 1 and 2 of PlateEdgeMode less GetInt(0) choose K1. Any other value, case 2
            ' with IsRigid True, or a section index matching neither inner case leaves K1 at 0. Pn
            ' is then 0, so any nonzero |Pf| in the demand branch requires a stiffener.
            Select Case BeamPlate.PlateEdgeMode - BinaryResources.GetInt(0)
                Case 0
                    K1 = BinaryResources.GetDouble(17)
                Case 1
                    K1 = BinaryResources.GetDouble(9)
                Case 2
                    If Not BeamPlate.IsRigid Then
                        Select Case BeamPlate.SectionIndex
                            Case BinaryResources.GetInt(0)
                                ' The span left after subtracting the secondary D (bf for section
                                ' GetInt(3)), adjusted by the same Boolean-driven cosine as in
                                ' K1_9, is compared with tf times the index-85 constant. A shorter
                                ' span picks the index-17 factor; otherwise the index-9 factor is
                                ' used.
                                Lchk = BeamPlate.SpanLength - BeamPlate.SecondaryBeam.D / Math.Cos((BeamPlate.HasWebStiffener < CBool(BinaryResources.GetInt(1))) * BeamPlate.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                If Lchk < BeamPlate.Beam.tf * BinaryResources.GetDouble(85) Then
                                    K1 = BinaryResources.GetDouble(17)
                                Else
                                    K1 = BinaryResources.GetDouble(9)
                                End If
                            Case BinaryResources.GetInt(3)
                                Lchk = BeamPlate.SpanLength - BeamPlate.SecondaryBeam.bf / Math.Cos((BeamPlate.HasFlangeStiffener < CBool(BinaryResources.GetInt(1))) * BeamPlate.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                If Lchk < BeamPlate.Beam.tf * BinaryResources.GetDouble(85) Then
                                    K1 = BinaryResources.GetDouble(17)
                                Else
                                    K1 = BinaryResources.GetDouble(9)
                                End If
                        End Select
                    End If
            End Select
            If Pf >= BinaryResources.GetDouble(8) Then
                'uplift
                LRFDequation1.StiffenersRequired = -1
            Else
                Pn = K1 * Camber * BinaryResources.GetDouble(1874) * Math.Pow(BeamPlate.Beam.tf, BinaryResources.GetDouble(11)) * BeamPlate.Beam.Fy
                LRFDequation1.ResistanceProvided = Pn
                If Pn < Math.Abs(Pf) Then
                    LRFDequation1.StiffenersRequired = BinaryResources.GetInt(0)
                    ' Only the tension force is set: the demand magnitude minus Pn.
                    LRFDequation1.StiffenerForceReqT = Math.Abs(Pf) - Pn
                End If
            End If
            Return LRFDequation1
        End Function

        ''' <summary>
        ''' Same branch test as ASD K1_2_3, but resistance is the force (k multiple + Nbear) * Fy *
        ''' tw, compared directly with the larger demand magnitude. Status and force fields keep the
        ''' constructor's values unless a branch writes them.
        ''' </summary>
        Public Function LRFDEquationK1_2_3(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomp As Double, ByVal pflangetens As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            'beam web local yeilding
            Dim LRFDequation2 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(3))
            Dim LRFDequation3 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(2))

            Dim PfbTotArm As Double = Math.Max(Math.Abs(pflangecomp), Math.Abs(pflangetens))
            Dim Rn_w As Double

            If BeamPlate.PlateEdgeMode <> BinaryResources.GetInt(3) AndAlso (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(0) OrElse (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso BeamPlate.SpanLength <= BeamPlate.Beam.D + If((BeamPlate.SectionIndex = BinaryResources.GetInt(0)), BeamPlate.SecondaryBeam.D / BinaryResources.GetDouble(11), (If((BeamPlate.SectionIndex = BinaryResources.GetInt(3)), BeamPlate.SecondaryBeam.bf / BinaryResources.GetDouble(11), 0))))) Then
                Rn_w = ((BinaryResources.GetDouble(101) * BeamPlate.Beam.k) + IandCSHW.Nbear) * BeamPlate.Beam.Fy * BeamPlate.Beam.tw
                LRFDequation3.ResistanceProvided = Rn_w

                ' With compression 130 and tension -40, PfbTotArm is 130; against Rn_w 100 only a
                ' compression force of 30 is set, because |-40| does not exceed Rn_w.
                If Rn_w < PfbTotArm Then
                    LRFDequation3.StiffenersRequired = BinaryResources.GetInt(0)
                    If pflangetens < BinaryResources.GetDouble(8) And Math.Abs(pflangetens) > Rn_w Then
                        LRFDequation3.StiffenerForceReqT = Math.Abs(pflangetens) - Rn_w
                    End If
                    If pflangecomp > BinaryResources.GetDouble(8) And pflangecomp > Rn_w Then
                        LRFDequation3.StiffenerForceReqC = pflangecomp - Rn_w
                    End If
                End If
                LRFDequation2.StiffenersRequired = -1
            Else
                Rn_w = ((BinaryResources.GetDouble(60) * BeamPlate.Beam.k) + IandCSHW.Nbear) * BeamPlate.Beam.Fy * BeamPlate.Beam.tw
                LRFDequation2.ResistanceProvided = Rn_w
                If Rn_w < PfbTotArm Then
                    LRFDequation2.StiffenersRequired = BinaryResources.GetInt(0)
                    If pflangetens < BinaryResources.GetDouble(8) And Math.Abs(pflangetens) > Rn_w Then
                        LRFDequation2.StiffenerForceReqT = Math.Abs(pflangetens) - Rn_w
                    End If
                    If pflangecomp > BinaryResources.GetDouble(8) And pflangecomp > Rn_w Then
                        LRFDequation2.StiffenerForceReqC = pflangecomp - Rn_w
                    End If
                End If
                LRFDequation3.StiffenersRequired = -1
            End If
            Return {LRFDequation2, LRFDequation3}.ToList
        End Function
        ''' <summary>
        ''' Three equations, all scaled by Qf (index 234). Equation 4 covers the same mode and span
        ''' cases as ASD K1_4_5; otherwise equations 5 and 6 are chosen by Nbear/D against the
        ''' index-82 limit.
        ''' </summary>
        Public Function LRFDEquationK1_4_5(ByRef BeamPlate As SteelConnection.ConnectionInput, ByVal pflangecomp As Double, ByVal pflangetens As Double, ByRef IandCSHW As SteelConnection.ConnectionResults) As List(Of SteelConnection.StiffenerEquation)
            'web Local Crippling
            Dim Qf As Double = BinaryResources.GetDouble(234)
            Dim Rn_w As Double
            ' Takes the signed larger of the two inputs; below the threshold all three equations
            ' are marked -1.
            Dim PfbTotArm As Double = Math.Max(pflangecomp, pflangetens)
            Dim LRFDequation4 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(15))
            Dim LRFDequation5 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(16))
            Dim LRFDequation6 As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(17))

            If PfbTotArm < BinaryResources.GetDouble(8) Then
                LRFDequation4.StiffenersRequired = -1
                LRFDequation5.StiffenersRequired = -1
                LRFDequation6.StiffenersRequired = -1
            Else
                If BeamPlate.PlateEdgeMode = BinaryResources.GetInt(3) OrElse Not (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(0) OrElse (BeamPlate.PlateEdgeMode = BinaryResources.GetInt(2) AndAlso BeamPlate.SpanLength <= BeamPlate.Beam.D / BinaryResources.GetDouble(11) + (If((BeamPlate.SectionIndex = BinaryResources.GetInt(0)), BeamPlate.SecondaryBeam.D / BinaryResources.GetDouble(11), (If((BeamPlate.SectionIndex = BinaryResources.GetInt(3)), BeamPlate.SecondaryBeam.bf / BinaryResources.GetDouble(11), 0)))))) Then
                    Rn_w = Qf * BinaryResources.GetDouble(2717) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (IandCSHW.Nbear / BeamPlate.Beam.D) * (BeamPlate.Beam.tw / BeamPlate.Beam.tf) ^ BinaryResources.GetDouble(83)) * (BeamPlate.Beam.Fy * BeamPlate.Beam.tf / BeamPlate.Beam.tw) ^ BinaryResources.GetDouble(17)
                    LRFDequation4.ResistanceProvided = Rn_w
                    LRFDequation4.StiffenersRequired = BinaryResources.GetInt(1)
                    ' Whether a stiffener is needed is decided by IandCSHW.Pbf, while the force
                    ' uses PfbTotArm. From DesignLRFD, pflangecomp is that same Pbf, so the two
                    ' differ only when pflangetens is larger.
                    If IandCSHW.Pbf > Rn_w Then
                        LRFDequation4.StiffenersRequired = BinaryResources.GetInt(0)
                        LRFDequation4.StiffenerForceReqC = PfbTotArm - Rn_w
                    End If
                    LRFDequation5.StiffenersRequired = -1
                    LRFDequation6.StiffenersRequired = -1

                Else
                    ' For short bearing, equation 5 uses the index-3067 coefficient with the same
                    ' bracket as equation 4, and equation 6's resistance is set to the threshold
                    ' constant.
                    If IandCSHW.Nbear / BeamPlate.Beam.D <= BinaryResources.GetDouble(82) Then
                        Rn_w = Qf * BinaryResources.GetDouble(3067) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * (IandCSHW.Nbear / BeamPlate.Beam.D) * (BeamPlate.Beam.tw / BeamPlate.Beam.tf) ^ BinaryResources.GetDouble(83)) * (BeamPlate.Beam.Fy * BeamPlate.Beam.tf / BeamPlate.Beam.tw) ^ BinaryResources.GetDouble(17)
                        LRFDequation5.ResistanceProvided = Rn_w
                        LRFDequation4.StiffenersRequired = -1
                        LRFDequation5.StiffenersRequired = BinaryResources.GetInt(1)

                        LRFDequation6.StiffenersRequired = -1
                        LRFDequation6.ResistanceProvided = BinaryResources.GetDouble(8)

                        If IandCSHW.Pbf > Rn_w Then
                            LRFDequation5.StiffenersRequired = BinaryResources.GetInt(0)
                            LRFDequation5.StiffenerForceReqC = PfbTotArm - Rn_w
                        End If
                    End If
                    ' For longer bearing, the bracket uses the index-15 multiple of Nbear/D less
                    ' the index-82 limit. A NaN Nbear/D passes neither test, so equations 5 and 6
                    ' keep their constructor status.
                    If IandCSHW.Nbear / BeamPlate.Beam.D > BinaryResources.GetDouble(82) Then
                        Rn_w = Qf * BinaryResources.GetDouble(3067) * BeamPlate.Beam.tw ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + (BinaryResources.GetDouble(15) * IandCSHW.Nbear / BeamPlate.Beam.D - BinaryResources.GetDouble(82)) * (BeamPlate.Beam.tw / BeamPlate.Beam.tf) ^ BinaryResources.GetDouble(83)) * (BeamPlate.Beam.Fy * BeamPlate.Beam.tf / BeamPlate.Beam.tw) ^ BinaryResources.GetDouble(17)
                        LRFDequation6.ResistanceProvided = Rn_w
                        LRFDequation4.StiffenersRequired = -1
                        LRFDequation5.StiffenersRequired = -1
                        LRFDequation6.StiffenersRequired = BinaryResources.GetInt(1)
                        LRFDequation5.ResistanceProvided = BinaryResources.GetDouble(8)
                        If IandCSHW.Pbf > Rn_w Then
                            LRFDequation6.StiffenersRequired = BinaryResources.GetInt(0)
                            LRFDequation6.StiffenerForceReqC = PfbTotArm - Rn_w
                        End If
                    End If
                    ' Every path through this branch marks equation 4 as -1, whichever of
                    ' equations 5 and 6 was evaluated.
                    LRFDequation4.StiffenersRequired = -1
                End If
            End If

            ' Returns equations 4, 5 and 6 in that order, which is the order AddRange appends them
            ' to STIFFEQ.
            Return {LRFDequation4, LRFDequation5, LRFDequation6}.ToList
        End Function
    End Class
End Module
