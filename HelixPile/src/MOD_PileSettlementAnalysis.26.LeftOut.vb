Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Resources
Imports DeepEX

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Walks nodes i1 to i2 starting from the bottom load Pbot and displacement yBot. At each
        ''' node the shaft spring kShaft(i) turns the load carried so far into extra displacement.
        ''' The soil spring PYshaft(i) then adds its load at the new displacement. The function
        ''' returns the accumulated load, and yTop receives the accumulated displacement.
        ''' </summary>
        Public Function IterateShaftSprings_P_NLshaft(ByRef Pbot As Double, ByRef yBot As Double, _
                                                      ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, _
                                                      ByRef kShaft As List(Of MOD_HelicalPileResults.PYresponse), _
                                                      ByRef i1 As Integer, ByRef i2 As Integer, _
                                                      ByRef yTop As Double, _
                                                      ByVal IgnoreSoilSprings As Boolean) As Double
            Dim y, P, yPrev, PprevShaft, y_shaft(i2) As Double
            Dim i, ip, j As Integer
            Dim PYresults As MOD_HelicalPileResults.PYresponse

            yPrev = yBot
            PprevShaft = Pbot
            If IgnoreSoilSprings = False Then
                For i = i1 To i2
                    'find the load on the anchor shaft
                    'From the spring above node i
                    If kShaft(i).P.GetUpperBound(0) > 0 Then
                        ' Compression is taken at the load before this node's soil spring is
                        ' added, so swapping the two blocks changes the result. A curve with a
                        ' single point is skipped.
                        PYresults = kShaft(i)
                        y = ReturnYatP(PYresults, PprevShaft)
                        kShaft(i) = PYresults
                        yPrev = yPrev + y
                        y_shaft(i) = y
                    End If
                    ' A soil curve whose second y is not above zero adds no load.
                    If PYshaft(i).y(1) > 0 Then
                        P = MOD_PileSettlementAnalysis.PileAnalysisCalculator.ReturnPatY(PYshaft(i), yPrev)

                        PprevShaft = PprevShaft + P 'Down movement will have negative P
                    End If

                Next i
                yTop = yPrev
            Else
                ' With soil springs ignored the load stays at Pbot and only shaft compression
                ' accumulates.
                For i = i1 To i2
                    'find the load on the anchor shaft
                    'From the spring above node i
                    If kShaft(i).P.GetUpperBound(0) > 0 Then
                        PYresults = kShaft(i)
                        y = ReturnYatP(PYresults, PprevShaft)
                        kShaft(i) = PYresults
                        yPrev = yPrev + y
                        y_shaft(i) = y
                    End If
                Next i
                yTop = yPrev
            End If

            Return PprevShaft

        End Function

        ''' <summary>
        ''' Takes the arithmetic mean of E, and of G = E/(2(1+v)), over every layer of stress point
        ''' MyN. Gave receives the mean G. With E=10000 and v=0.25, G is 4000. When StressPoints is
        ''' Nothing, both results are 0.
        ''' </summary>
        Public Function ReturnAverageE(ByRef MyN As Integer, ByRef Gave As Double, ByRef IsForSideB As Boolean, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim E_i, G_i As Double()
            Dim Etot, Gtot As Double
            Dim Eavg, Gavg As Double
            Dim i As Integer
            Dim iMax As Integer

            If Not HRES.StressPoints Is Nothing Then
                iMax = HRES.StressPoints(MyN).SL.GetUpperBound(0)
                ReDim E_i(iMax)
                ReDim G_i(iMax)
                For i = 0 To iMax
                    E_i(i) = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i), HRES.StressPoints(MyN).SVeff(i), IsForSideB)
                    G_i(i) = E_i(i) / (2 * (1 + HRES.StressPoints(MyN).SL(i).PoissonRatio))
                    Etot = Etot + E_i(i)
                    Gtot = Gtot + G_i(i)
                Next i
                Eavg = Etot / (1 + iMax)
                Gavg = Gtot / (1 + iMax)

            End If
            Gave = Gavg
            Return Eavg
        End Function

        ''' <summary>
        ''' rho = PI/4*(qA/Eb)*Dbase*(1-v^2)*0.85. With qA=100, Eb=10000, Dbase=1 and v=0.3, rho is
        ''' about 0.0061. Eb=0 returns 0 instead of dividing. The function is declared without As,
        ''' so the value comes back as an Object holding a Double.
        ''' </summary>
        Public Function CircularFooting_Settlement(ByRef qA As Double, _
                                             ByRef Eb As Double, _
                                             ByRef Dbase As Double, _
                                             ByRef v As Double)
            'Gazetas 1983
            Dim muZ As Double = 0.85
            Dim rho As Double

            If Eb <> 0 Then
                rho = PI / 4 * (qA / Eb) * Dbase * (1 - v ^ 2) * muZ
            Else
                rho = 0
            End If

            Return rho
        End Function

        ''' <summary>
        ''' Strain grows without bound as s1-s3 approaches qa/rF. With qa=100, rF=0.9, E50=5000,
        ''' s1-s3=50 and exp=1 the strain is about 0.0091. Past qa/rF the base is negative, and a
        ''' non-integer exp then gives NaN.
        ''' </summary>
        Public Shared Function ExponentialModel_Strain(ByRef E50 As Double, ByRef rF As Double, _
                                                 ByRef s1 As Double, ByRef s3 As Double, _
                                                 ByRef qa As Double, _
                                                 ByRef exp As Double) As Double
            Return qa / rF / (2 * E50) * ((s1 - s3) / (qa / rF - (s1 - s3))) ^ exp
        End Function

        Public Shared Function ExponentialModel_EquivalentE(ByRef qa As Double, _
                         ByRef s1 As Double, ByRef s3 As Double, _
                         ByRef e1 As Double) As Double
            ' Divides the remaining strength qa-(s1-s3) by the strain e1. When e1 is zero or
            ' negative the function falls through and returns 0.
            If e1 > 0 Then
                Return (qa - (s1 - s3)) / e1
            End If
        End Function

        Public Function VerticalSoilSpringSettlement(ByRef PER As Double, ByRef Ps As Double, _
                                               ByRef Ds As Double, ByRef Us As Double, _
                                               ByRef G As Double, ByRef DL As Double, _
                                               ByRef MyI As ProjectInfoHelper.ProjectInfo2, _
                                               ByRef RATj As Double, _
                                               ByRef MyEXP As Double, ByRef SpringType As Integer) As Double


            Dim p0, rho As Double
            ' RATj must be positive: Log gives -Infinity at 0 and NaN below it. With RATj=10, p0
            ' is 2.303.
            p0 = Log(RATj)

            If SpringType = 0 Then
                ' Type 0 takes the unit shear from the capacity Us. With Us=100, PER=1 and DL=2 it
                ' is 50. With G=5000, Ds=0.3, Ps=50 and MyEXP=1 the result is
                ' 2.303*50/10000*0.3*0.5, about 0.0017.
                rho = Us / (PER * DL)

                Return p0 * (rho / (2 * G)) * Ds * (Ps / Us) ^ MyEXP
            ElseIf SpringType = 2 Then

                'U max used here is the loading now
                rho = Ps / (PER * DL)

                ' Type 2 and every other type use the same formula, with the unit shear taken from
                ' the current load Ps. Ps/(Us-Ps) grows without bound as Ps nears Us, and Ps equal
                ' to Us divides by zero.
                Return p0 * (rho / (2 * G)) * Ds * (Ps / (Us - Ps)) ^ MyEXP
            Else

                'U max used here is the loading now
                rho = Ps / (PER * DL)

                Return p0 * (rho / (2 * G)) * Ds * (Ps / (Us - Ps)) ^ MyEXP
            End If
        End Function
        Public Shared Sub ResizePYresponse(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef n As Integer)
            ' ReDim without Preserve clears both arrays. n is the upper bound, so each array holds
            ' n+1 points.
            ReDim PY.y(n)
            ReDim PY.P(n)

        End Sub
        Public Shared Sub PassPtoPYresponse(ByRef PY As MOD_HelicalPileResults.PYresponse, _
                                            ByRef myPult As Double, ByRef nDIV As Integer, ByRef PmaxPercent As Double, _
                                            ByRef OptConsiderOCR As Boolean, ByRef PPastMax As Double)
            Dim Plus As Integer = 12
            Dim i As Integer
            ResizePYresponse(PY, nDIV + Plus + 2)
            ' Indices Plus to nDIV+Plus-1 take nDIV equal steps of myPult/(nDIV+1) and never reach
            ' myPult. With nDIV=4 and myPult=100 they are 20, 40, 60 and 80. The tail is then the
            ' midpoint 90, PmaxPercent*myPult (99 at 0.99) and myPult (100). P stays ascending
            ' only while PmaxPercent is above the midpoint fraction 0.5*(1+nDIV/(nDIV+1)). At 0.99
            ' that holds for nDIV up to 48.
            For i = Plus To nDIV + Plus - 1
                PY.P(i) = myPult * (i - Plus + 1) / (nDIV + 1)
            Next
            'the first points are set close to 0
            PY.P(1) = PY.P(Plus) / 500000000.0
            ' The near-zero points are scaled from P(Plus), so they must be set after the loop has
            ' filled it. Index 0 stays 0, so the curve starts at the origin. With P(Plus)=20, P(1)
            ' is 4E-8 and P(11) is 5.
            PY.P(2) = PY.P(Plus) / 200000000.0
            PY.P(3) = PY.P(Plus) / 100000000.0
            PY.P(4) = PY.P(Plus) / 10000000.0
            PY.P(5) = PY.P(Plus) / 1000000.0
            PY.P(6) = PY.P(Plus) / 500000.0
            PY.P(7) = PY.P(Plus) / 1000.0
            PY.P(8) = PY.P(Plus) / 100.0
            PY.P(9) = PY.P(Plus) / 50.0
            PY.P(10) = PY.P(Plus) / 10.0
            PY.P(11) = PY.P(Plus) / 4.0
            'To help the curve converge the mid point between the last point and ultimate capacity is made
            PY.P(nDIV + Plus) = 0.5 * (myPult + PY.P(nDIV + Plus - 1))
            'To define the yield displacement the P must be reduced by the PmaxPercent
            PY.P(nDIV + 1 + Plus) = PmaxPercent * myPult
            'ymax is asymptotic to myPult, so a very large y number is set
            PY.P(nDIV + 2 + Plus) = myPult
            If OptConsiderOCR = True Then
                ' y is resized to the new P length only when a value was inserted. y holds only
                ' zeros at this point, so clearing it loses nothing.
                If GeometryHelpers.Array_InsertSequenceValue(PY.P, PPastMax) >= 0 Then
                    ReDim PY.y(PY.P.GetUpperBound(0))
                End If
            End If

        End Sub
        ''' <summary>
        ''' Rescales the curve so the load at ypeak equals myPult, cuts it at ypeak, and appends
        ''' nDIVs softening points that fall to the residual load. A plateau follows. If no point is
        ''' found at ypeak, or the load there is not positive, the curve is left unchanged.
        ''' </summary>
        Private Sub AdjustPYresponseSoftening(ByRef PY As MOD_HelicalPileResults.PYresponse, _
                                              ByRef myPult As Double, _
                                              ByRef ResidualRedRat As Double, _
                                              ByRef ePeak As Double, ByRef eFinal As Double, ByRef Rshear As Double, _
                                              ByRef nDIVs As Integer)
            Dim ypeak As Double = ePeak * Rshear
            Dim pDum As Double
            Dim y0 As Integer 'The first index of the softening P-y
            Dim yEND As Double 'The final y from the strain softening PUlt curve
            Dim yRES As Double 'This is the values extrapolated to the residual shear failure
            Dim i0 As Integer
            Dim pS, AlpS As Double
            Dim indxEND As Integer

            Dim rat As Double, Alf As Double
            Dim indx, yIndx As Integer
            '##############################################################
            '# Reduce the P values to limit by Pultimate
            '# AND TO SQUISH THE P-Y RELATION IN BY RSHEAR
            '# SINCE THE STRAIN SOFTENING REQUIRES A TAPERING CHANGE IN E50
            '# AS AN EXPONENTIAL DECREASE
            '##############################################################

            i0 = 0
            If Find_VALatX(PY.y, PY.P, ypeak, pDum, i0) Then
                'Return index just before
                If pDum > 0 Then

                    y0 = Find_StartPointInX(PY.y, ypeak)
                    Dim amult As Double = myPult / pDum 'convert the peak point to the original load
                    MultiplyPY(PY, amult)
                    'This yEND is used to see if the maximum strain point exceeds the
                    '# bounds of the P - y curve
                    yEND = PY.y(PY.y.GetUpperBound(0))
                    indx = y0
                    ' An exact match at y0 becomes the peak point. Otherwise the next index is
                    ' used, so the last point below ypeak is kept.
                    If PY.y(y0) = ypeak Then
                        indx = y0
                    Else
                        indx = y0 + 1
                    End If
                    ' Truncation keeps points 0 to indx, and the kept end point is then
                    ' overwritten with (ypeak, myPult).
                    ReDim Preserve PY.P(indx)
                    ReDim Preserve PY.y(indx)
                    PY.P(indx) = myPult
                    PY.y(indx) = ypeak

                    '##############################################################
                    '# Recompute the SS-Ult array over the softened array
                    '##############################################################
                    yRES = eFinal * Rshear
                    'Exponential factor for the convergence at y_PEAK
                    pS = 1.0
                    indxEND = indx + nDIVs
                    ReDim Preserve PY.P(indxEND + 1)
                    ReDim Preserve PY.y(indxEND + 1)
                    For i0 = 1 To nDIVs 'subdivide the interval over the softening section
                        yIndx = y0 + i0
                        AlpS = PI * i0 / nDIVs
                        ' y moves from ypeak toward yRES as rat^(1+rat). At rat=0.5 it has covered
                        ' 0.354 of the distance, and at rat=1 it reaches yRES.
                        rat = i0 / nDIVs
                        Alf = Cos(AlpS)
                        '## Converting P-y to Exponential function and reducing yTotal to Rshear
                        PY.y(yIndx) = ypeak + (yRES - ypeak) * rat ^ (pS + rat)

                        ' This is a half-cosine drop. Alf runs from 1 to -1, so P falls from
                        ' myPult to myPult*(1-ResidualRedRat). With ResidualRedRat=0.4 and
                        ' nDIVs=4, step 2 gives 0.8*myPult and step 4 gives 0.6*myPult.
                        PY.P(yIndx) = myPult * (1 - 0.5 * ResidualRedRat + 0.5 * ResidualRedRat * Alf)
                    Next
                    '### The last two points are to set the Ultimate capacity at the fully mobilized deformation  ypeak = ymax/50
                    PY.y(indxEND) = 0.5 * (yRES + yEND)
                    ' The last two points hold the residual load flat out to yEND, the former end
                    ' of the curve. y stays ascending only while yRES is below yEND.
                    PY.P(indxEND) = PY.P(indxEND - 1)
                    PY.y(indxEND + 1) = yEND
                    PY.P(indxEND + 1) = PY.P(indxEND - 1)
                End If
            End If

        End Sub 'SOFTENING
        Public Shared Function ReturnPatY(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef y As Double) As Double
            Dim yMAX, p As Double
            yMAX = PY.y(PY.y.GetUpperBound(0))
            ' Past the last y the last P is returned, which gives a flat plateau. Curves built by
            ' PassPtoPYresponse end at myPult.
            If y <= yMAX Then
                Find_VALatX(PY.y, PY.P, y, p)
            Else
                p = PY.P(PY.P.GetUpperBound(0))
            End If

            Return p

        End Function
        Public Shared Function ReturnYatP(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef p As Double) As Double
            Dim PULT, y As Double
            PULT = PY.P(PY.P.GetUpperBound(0))

            ' Loads above the last P return the last y, the largest displacement on the curve,
            ' with no extrapolation.
            If p <= PULT Then
                Find_VALatX(PY.P, PY.y, p, y)
            Else
                y = PY.y(PY.P.GetUpperBound(0))
            End If

            Return y
        End Function


        Private Function IntegrateStressPointsShaftFriction(ByRef STRP As MOD_HelicalPileResults.StressPoint, _
                                                ByRef i1 As Integer, ByRef i2 As Integer, ByRef PER As Double, _
                                                ByRef DL As Double) As Double
            'This function is used to return the total area, where p = tf_shaft
            DL = StressPointDistanceFromNodes(i1, i2, STRP)
            ' Trapezoid rule over the element, and DL is also returned to the caller. With DL=1,
            ' PER=0.5 and tf_shaft of 10 and 20 the result is 7.5.
            Return 0.5 * DL * PER * (STRP.tf_shaft(i1) + STRP.tf_shaft(i2))

        End Function
        Private Function IntegrateStressPointsCylinderFriction(ByRef STRP As MOD_HelicalPileResults.StressPoint, _
                                               ByRef i1 As Integer, ByRef i2 As Integer, ByRef DL As Double, _
                                               ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'This function is used to return the total area, where p = tf_cylinder
            DL = StressPointDistanceFromNodes(i1, i2, STRP)
            ' Uses the mean perimeter of the two cylinder diameters. Alpha is the taper angle from
            ' the radius change over DL. With diameters 1.0 and 0.8, ConvDX=1 and DL=1 it is
            ' atan(0.1), about 5.7 degrees, and Cos(Alpha) is 0.995.
            Dim PER As Double = 0.5 * PI * (STRP.D_Cylinder(i1) + STRP.D_Cylinder(i2)) * MyI.ConvDX
            Dim Alpha As Double
            Alpha = Atan((STRP.D_Cylinder(i1) - STRP.D_Cylinder(i2)) * MyI.ConvDX * 0.5 / DL)
            Return 0.5 * DL * PER * (STRP.tf_cylinder(i1) + STRP.tf_cylinder(i2)) * Cos(Alpha)

        End Function
        '############################################################
        '###  Set the Jardine PYresponse curves

        Public Sub SetPYshaftSpringNH( _
            ByRef MyN As Integer, _
            ByRef i1 As Integer, ByRef i2 As Integer, _
            ByRef H As MOD_Helical.Helical_Anchor, _
            ByRef DS1 As SummaryTableBuilder.DesignSection, _
            ByRef nDIV As Integer, _
            ByRef PYshaft As MOD_HelicalPileResults.PYresponse, _
            ByRef OptCreateReverse As Boolean, _
            ByRef OptIsCylinder As Boolean, _
            ByRef yDIRmult As Integer, _
            ByRef HP As MOD_Helical.Helical_Pile, _
            ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, _
            ByRef HRES As MOD_HelicalPileResults.HelicalPileResults)

            Dim myPShaft As Double
            Dim PerA, PerB, PerAvg, DlAvg2 As Double
            Dim E1, G1 As Double
            Dim beta As Integer = 3 'approximate plasticity factor
            Dim Efactor As Double = HA.Settlement_Shaft_EXP
            Dim Rshear_skin As Double = HA.Settlement_Shaft_RM 'This is the residual shear strength
            Dim Dstart As Double = StressPointDistanceFromStart(i1, HRES.StressPoints(MyN))
            Dim k, ksect, ihx As Integer

            Dim Nelements As Integer = HP.Li.Count 'This is the number of Helical Elements

            ' The first element containing Dstart is used. If none contains it, ksect keeps its
            ' earlier value, which is 0 on the first search.
            For k = 1 To Nelements
                If HP.Li.Item(k - 1).isWithIn(Dstart) Then
                    ksect = k - 1
                    Exit For
                End If
            Next
            '### Obtain the perimeter of section NodeB (i1)
            PerB = (ModMain.NonHelicalSections.Item(HP.Li.Item(ksect).NonHelicalIndex).getPerimeter * DS1.ProjectInfo.ConvDX)

            'UPDATE: 06/27/2013, call to INTEGRATE NOT used here

            Dstart = StressPointDistanceFromStart(i1, HRES.StressPoints(MyN))
            Nelements = HP.Li.Count
            For k = 1 To Nelements
                If HP.Li.Item(k - 1).isWithIn(Dstart) Then
                    ksect = k - 1
                    Exit For
                End If
            Next
            '### Obtain the perimeter of section NodeA (i1)

            PerA = (ModMain.NonHelicalSections.Item(HP.Li.Item(ksect).NonHelicalIndex).getPerimeter * DS1.ProjectInfo.ConvDX)

            PerAvg = 0.5 * (PerA + PerB)
            'UPDATE: 06/27/2013, NO ROUNDED CORNERS
            myPShaft = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), i1, i2, PerAvg, DlAvg2)

            '### IF a reverse oriented anchor is created, then a positive
            '#   y displacement is a negative P
            If OptCreateReverse = False Then
                ' A zero friction capacity gets a zero spring instead, because PassPtoPYresponse
                ' would fill P with zeros.
                If myPShaft <> 0 Then
                    Call PassPtoPYresponse(PYshaft, myPShaft, nDIV, 0.99, False, 0.0)

                    E1 = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i2), HRES.StressPoints(MyN).SVeff(i2), True) / 2 * (1 + HRES.StressPoints(MyN).SL(i2).PoissonRatio)
                    G1 = PerA / DS1.ProjectInfo.ConvDX

                    Call SetPYresponse_ShaftFriction(PYshaft, E1, PerAvg, G1, beta, myPShaft, DlAvg2, _
                                                      DS1.ProjectInfo, 1.0E-08, Efactor, Rshear_skin, _
                                                      HRES.StressPoints(MyN).SL(i2).Model, HRES.StressPoints(MyN).SL(i2).UseStrainSoftening, _
                                                      HRES.StressPoints(MyN).SL(i2), G1, HA, HP)

                Else
                    Call SetPYresponzeZeroSpring(PYshaft, PerAvg)
                End If
                If yDIRmult <> 1 Then
                    'This case is the case when the shaft displacement is in the
                    'positive (+y) direction, i.e., the helix would be oriented upwards
                    Call MultiplyPY(PYshaft, yDIRmult, yDIRmult)
                End If

            Else
                '### Reverse orientation.  If a negative shaft displacement occurs and then
                '#   a negative axial load is placed on the anchor shaft,
                '#   then the soil is loaded with a positive force
                Dim myPShaft2 As MOD_HelicalPileResults.PYresponse
                If myPShaft <> 0 Then
                    Call PassPtoPYresponse(myPShaft2, myPShaft, nDIV, 0.99, False, 0.0)
                    E1 = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i2), HRES.StressPoints(MyN).SVeff(i2), True) / 2 * (1 + HRES.StressPoints(MyN).SL(i2).PoissonRatio)
                    G1 = PerA / DS1.ProjectInfo.ConvDX
                    Call SetPYresponse_ShaftFriction(myPShaft2, E1, PerAvg, G1, beta, myPShaft, DlAvg2, _
                                                      DS1.ProjectInfo, HP.MyPlates(0).D, Efactor, Rshear_skin, _
                                                     HRES.StressPoints(0).SL(i2).Model, HRES.StressPoints(MyN).SL(i2).UseStrainSoftening, HRES.StressPoints(MyN).SL(i2), _
                                                      G1, HA, HP)

                Else
                    Call SetPYresponzeZeroSpring(myPShaft2, PerAvg)
                End If
                ' The mirrored curve has 2*i1Dum+1 points. Source points i1Dum down to 1 are
                ' negated first, then points 0 to i1Dum are copied as they are. Index 0 is copied
                ' once, so the origin is not duplicated. A source P of 0, 10, 20 gives -20, -10,
                ' 0, 10, 20.
                Dim i1Dum As Integer = myPShaft2.P.GetUpperBound(0)

                Dim i2Dum As Integer = 2 * i1Dum
                ihx = -1
                ReDim PYshaft.P(i2Dum)
                ReDim PYshaft.y(i2Dum)
                For k = i1Dum To 1 Step -1
                    ihx = ihx + 1
                    PYshaft.P(ihx) = -myPShaft2.P(k)
                    PYshaft.y(ihx) = -myPShaft2.y(k)
                Next
                For k = 0 To i1Dum
                    ihx = ihx + 1
                    PYshaft.P(ihx) = myPShaft2.P(k)
                    PYshaft.y(ihx) = myPShaft2.y(k)
                Next


            End If

        End Sub
        Public Sub SetPYshaftSpring( _
        ByRef MyN As Integer, _
        ByRef i1 As Integer, ByRef i2 As Integer, _
        ByRef H As MOD_Helical.Helical_Anchor, _
        ByRef DS1 As SummaryTableBuilder.DesignSection, _
        ByRef nDIV As Integer, _
        ByRef PYshaft As MOD_HelicalPileResults.PYresponse, _
        ByRef OptCreateReverse As Boolean, _
        ByRef OptIsCylinder As Boolean, _
        ByRef yDIRmult As Integer, _
        ByRef HP As MOD_Helical.Helical_Pile, _
        ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, _
        ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, _
        ByVal MyFIN As PileFinModule.PileFinConfiguration _
        )

            Dim myPShaft As Double
            Dim PerA, PerB, PerAvg, dlAvg As Double
            Dim E1, G1 As Double
            Dim beta As Integer = 3 'approximate plasticity factor
            Dim Efactor As Double = HA.Settlement_Shaft_EXP
            Dim Rshear_skin As Double = HA.Settlement_Shaft_RM 'This is the residual shear strength
            Dim i, k As Integer
            Dim R1 As Double
            If MyFIN Is Nothing = True Then
                PerB = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i1, H, DS1, HP, Nothing)
                PerA = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i2, H, DS1, HP, Nothing)
            Else
                PerB = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i1, H, DS1, HP, MyFIN)
                PerA = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i2, H, DS1, HP, MyFIN)
            End If


            PerAvg = 0.5 * (PerA + PerB) 'this is the effective perimeter
            ' For cylinder elements the perimeter passed on is PI*D_Cylinder(i2)*ConvDX, taken at
            ' node i2, which replaces the shaft average. The friction itself is integrated from
            ' both diameters.
            If OptIsCylinder = True Then
                myPShaft = IntegrateStressPointsCylinderFriction(HRES.StressPoints(MyN), i1, i2, dlAvg, DS1.ProjectInfo)
                R1 = HRES.StressPoints(MyN).D_Cylinder(i2)
                PerAvg = PI * R1 * DS1.ProjectInfo.ConvDX
            Else
                'UPDATE: 06/27/2013, NO ROUNDED CORNERS
                myPShaft = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), i1, i2, PerAvg, dlAvg)
            End If

            '### IF a reverse oriented anchor is created, then a positive
            '#   y displacement is a negative P
            If OptCreateReverse = False Then
                If myPShaft <> 0 Then
                    Call PassPtoPYresponse(PYshaft, myPShaft, nDIV, 0.99, False, 0.0)

                    E1 = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i2), HRES.StressPoints(MyN).SVeff(i1), True) / 2 * (1 + HRES.StressPoints(MyN).SL(i2).PoissonRatio)
                    G1 = PerA / DS1.ProjectInfo.ConvDX

                    Call SetPYresponse_ShaftFriction(PYshaft, E1, PerAvg, G1, beta, myPShaft, dlAvg, _
                                                       DS1.ProjectInfo, HP.MyPlates(0).D, Efactor, Rshear_skin, _
                                                      HRES.StressPoints(0).SL(i2).Model, HRES.StressPoints(MyN).SL(i2).UseStrainSoftening, HRES.StressPoints(MyN).SL(i2), _
                                                       G1, HA, HP)


                Else
                    Call SetPYresponzeZeroSpring(PYshaft, PerAvg)
                End If
                If yDIRmult <> 1 Then
                    'This case is the case when the shaft displacement is in the
                    'positive (+y) direction, i.e., the helix would be oriented upwards
                    Call MultiplyPY(PYshaft, yDIRmult, yDIRmult)
                End If
            Else
                '### Reverse orientation.  If a negative shaft displacement occurs and then
                '#   a negative axial load is placed on the anchor shaft,
                '#   then the soil is loaded with a positive force
                Dim myPShaft2 As MOD_HelicalPileResults.PYresponse
                If myPShaft <> 0 Then
                    Call PassPtoPYresponse(myPShaft2, myPShaft, nDIV, 0.99, False, 0.0)

                    E1 = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i2), HRES.StressPoints(MyN).SVeff(i1), True) / 2 * (1 + HRES.StressPoints(MyN).SL(i2).PoissonRatio)
                    G1 = PerA / DS1.ProjectInfo.ConvDX

                    Call SetPYresponse_ShaftFriction(myPShaft2, E1, PerAvg, G1, beta, myPShaft, dlAvg, _
                                                       DS1.ProjectInfo, HP.MyPlates(0).D, Efactor, Rshear_skin, _
                                                       HRES.StressPoints(0).SL(i2).Model, HRES.StressPoints(MyN).SL(i2).UseStrainSoftening, HRES.StressPoints(MyN).SL(i2), _
                                                       G1, HA, HP)

                Else
                    Call SetPYresponzeZeroSpring(myPShaft2, PerAvg)
                End If
                ' This uses the same mirroring as the other spring routine, so the origin appears
                ' once and negative loads pair with negative displacements.
                Dim i1Dum As Integer = myPShaft2.P.GetUpperBound(0)

                Dim i2Dum As Integer = 2 * i1Dum
                i = -1
                ReDim PYshaft.P(i2Dum)
                ReDim PYshaft.y(i2Dum)
                For k = i1Dum To 1 Step -1
                    i = i + 1
                    PYshaft.P(i) = -myPShaft2.P(k)
                    PYshaft.y(i) = -myPShaft2.y(k)
                Next
                For k = 0 To i1Dum
                    i = i + 1
                    PYshaft.P(i) = myPShaft2.P(k)
                    PYshaft.y(i) = myPShaft2.y(k)
                Next


            End If

        End Sub
        '##############################################################################################
        '#   This subroutine sets the axial springs for the element profile, 
        '#   the axial springs can be activated if they are set with 'true' values for 
        '#   the axial crossing parameters so the helix is disabled and
        '#   must be used after the updated pile elements were estimated for each node
        '#   The pile elements can be modified to include helix plates and cones to 
        '#   be accounted for within this routine
        '#
        '#    IN: Node values X()and Z() must be updated before the elements are created so 
        '#        their elements can be used with the element shape and angle loaded
        '#        The element springs are found to compute the axial capacity curve
        '#        for each element in vertical force/ unit length (as you go down the 
        '#        pile oriented at a 30 degree angle, the width becomes narrower because
        '#        your are moving a fixed distance in the Z direction for the helix circle,
        '#        hence the foundation width must change.  The angle does not have to be 
        '#        35 degrees, for design the vertical component is uded to form the
        '#        design soil angle
        '#############################################################################################

        Public Sub SetPYshaftSpringsNH(ByRef MyN As Integer, _
                              ByRef H As MOD_Helical.Helical_Anchor, _
                              ByRef DS1 As SummaryTableBuilder.DesignSection, _
                              ByRef nDIV As Integer, _
                              ByRef OptConvertUnits As Boolean, _
                              ByRef OptCreateReverse As Boolean, _
                              ByRef yDIRmult As Integer, _
                              ByRef HP As MOD_Helical.Helical_Pile, _
                              ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, _
                              ByRef HRES As MOD_HelicalPileResults.HelicalPileResults)


            Dim i, i1, i2 As Integer
            'The capacity of the helix is organized as N#helices times
            '  (an elastic perfectly plastic capacity plus a full plasticty part)
            'All of the capacity shaft springs are (elastic, perfectly plastic + full plastic)

            i2 = HRES.StressPoints(MyN).AxialSpring.GetUpperBound(0)

            ' Spring i spans nodes i-1 and i, so AxialSpring(0) is not built here but is still
            ' unit-converted below. An upper bound of 0 builds no springs.
            For i = 1 To i2
                i1 = i - 1
                Call SetPYshaftSpringNH(MyN, i1, i, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpring(i), OptCreateReverse, _
                                        False, yDIRmult, HP, HA, HRES)
            Next i

            If OptConvertUnits = True Then
                i1 = HRES.StressPoints(MyN).AxialSpring.GetUpperBound(0)
                For i = 0 To i1
                    Call PYresponseModifyYunit(HRES.StressPoints(MyN).AxialSpring(i), DS1.ProjectInfo)
                Next i
            End If

        End Sub
        '##############################################################################################
        '#   This subroutine sets the axial springs for the element profile, 
        '#   so the helix is disabled and
        '#   must be used after the updated pile elements were estimated for each node
        '#   The pile elements can be modified to include helix plates and cones to 
        '#   be accounted for within this routine
        '#
        '#    IN: Node values X()and Z() must be updated before the elements are created so 
        '#        their elements can be used with the element shape and angle loaded
        '#        The element springs are found to compute the axial capacity curve
        '#        for each element in vertical force/ unit length (as you go down the 
        '#        pile oriented at a 30 degree angle, the width becomes narrower because
        '#        your are moving a fixed distance in the Z direction for the helix circle,
        '#        hence the foundation width must change.  The angle does not have to be 
        '#        35 degrees, for design the vertical component is uded to form the
        '#        design soil angle
        '#############################################################################################

        Public Sub SetPYshaftSprings(ByRef MyN As Integer, _
                                     ByRef H As MOD_Helical.Helical_Anchor, _
                                     ByRef DS1 As SummaryTableBuilder.DesignSection, _
                                     ByRef nDIV As Integer, _
                                     ByRef OptConvertUnits As Boolean, _
                                     ByRef OptCreateReverse As Boolean, _
                                     ByRef yDIRmult As Integer, _
                                     ByRef HP As MOD_Helical.Helical_Pile, _
                                     ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, _
                                     ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, _
                                     ByVal OptExamineFins As Boolean)

            'The capacity of the helix is organized as N#helices times
            '  (an elastic perfectly plastic capacity plus a full plasticty part)
            'All of the capacity shaft springs are (elastic, perfectly plastic + full plastic)
            Dim OPT_SmearedCapacity As Boolean
            'The FseriesWithZeroSpring results are the best estimates of the FX capacity method 
            'but for the springs, i don't see how the FX capacity distributes accross the section
            '### SEE if the capacity of the cylinder method is lower than individual plate method
            If HRES.FXcylinderMethod_ULT(MyN) < HRES.FXindividualPlate_ULT(MyN) Then
                ' Cylinder friction is considered only when the cylinder method gives the lower
                ' ultimate capacity for this stress point.
                OPT_SmearedCapacity = True
            End If
            '  1.    If the last point item does not exceed 10x the shaft diameter, 
            '#           then the capacity overlaps the helical bearing capacity and is deactivated

            Dim i, i2 As Integer
            Dim Zbot, Xbot, Ybot, Dbot, DTop As Double
            Dim Fins_Activated As Boolean
            Dim myIndex As Integer
            Dim myFIN As PileFinModule.PileFinConfiguration = Nothing
            If OptExamineFins = True Then
                If H.HasFins = True Then

                    myIndex = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                    ' A negative index means the tag was not found. myFIN then stays Nothing and
                    ' is passed on that way.
                    If myIndex >= 0 Then
                        myFIN = MOD_3D_Project.Project3D.PileFinConfigs(myIndex)
                    End If
                End If
            End If

            If OPT_SmearedCapacity = True Then
                i2 = HP.MyPlates.GetUpperBound(0)
                ' The pile bottom is the head point moved Lfree+Lfix along the pile. Angle is in
                ' degrees from horizontal, and AnglePlan sets the plan direction. With Angle=90
                ' and a length of 10, Zbot is Z-10 and Xbot and Ybot are essentially X and Y.
                Zbot = HP.Z - (HP.Lfree + HP.Lfix) * Sin(HP.Angle * PI / 180)
                Xbot = HP.X - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Cos(GeometryHelpers.ToRadians(HP.AnglePlan))
                Ybot = HP.Y - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Sin(GeometryHelpers.ToRadians(HP.AnglePlan))

                ' Dbot is the distance from the last plate in MyPlates to the pile bottom.
                Dbot = Sqrt(((HP.MyPlates(i2).X) - (Xbot)) ^ 2 + ((HP.MyPlates(i2).Z) - (Zbot)) ^ 2)
                '18/8/2011 CHANGE NOT MADE
                '### THE properties of multiple plates have to be considered in the future
                '### The method below is only for an anchor with one helix present

                For i = 1 To HRES.StressPoints(MyN).AxialSpring.GetUpperBound(0)
                    'CHECK POINT TO BE CONSIDERED A CYLINDER
                    DTop = Sqrt((HRES.StressPoints(MyN).X(i - 1) - Xbot) ^ 2 + (HRES.StressPoints(MyN).Z(i - 1) - Zbot) ^ 2 + ((HRES.StressPoints(MyN).Y(i - 1) - Ybot) ^ 2))
                    ' Elements whose top node lies within Dbot of the pile bottom use cylinder
                    ' friction, and Fins_Activated is passed as OptIsCylinder.
                    Fins_Activated = True
                    'CHECK POINT TO BE CONSIDERED NON CONE
                    If DTop > Dbot Then
                        Fins_Activated = False
                    End If
                    Call SetPYshaftSpring(MyN, i - 1, i, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpring(i), OptCreateReverse, Fins_Activated, yDIRmult, _
                                          HP, HA, HRES, myFIN)

                Next i
            Else
                For i = 1 To HRES.StressPoints(MyN).AxialSpring.GetUpperBound(0)
                    Call SetPYshaftSpring(MyN, i - 1, i, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpring(i), OptCreateReverse, False, yDIRmult, HP, HA, HRES, myFIN)
                Next i
            End If

            If OptConvertUnits = True Then
                i2 = HRES.StressPoints(MyN).AxialSpring.GetUpperBound(0)
                For i = 0 To i2
                    Call PYresponseModifyYunit(HRES.StressPoints(MyN).AxialSpring(i), DS1.ProjectInfo)
                Next i

            End If


        End Sub
    End Class

End Module
