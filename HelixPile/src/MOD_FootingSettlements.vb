Imports System.Math
Imports HelixPile.MODprojectInfo
Module MOD_FootingSettlements

    ''' <summary>
    ''' Sets one soil element's stress increments, its stress point and failure point, then its
    ''' compression. The order matters: p and q need all six increments, FindFailurePt needs p and
    ''' q, and ElementSettlement needs ptf.
    ''' </summary>
    Public Sub SetSoilElemIncrement(ByRef c As SimpleSoilCol, ByRef x As Double, ByRef y As Double, ByRef B As BoringHelpers.Boring, ByRef zSurface As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                    ByRef P As List(Of SimplePointLoad), ByRef BottomEL As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FC As FootingSettlementCalculator,
                                    ByRef OptUseBearingLimit As Boolean, ByRef OptConsiderOnlyPositiveIncrement As Boolean, ByRef LoadMethod As Integer, qExpCorrectionMethod As Integer, qRatio As Double,
                                    ByRef Soils As List(Of EarthPressure.SoilLayer2))
        ' MySoils is used for the stiffness; Soils is passed on only for the cohesive-soil check
        ' in the exponential correction.
        c.dSv = FC.StressSzIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS, OptConsiderOnlyPositiveIncrement, LoadMethod)
        Dim dSxNeg As Double = FC.StressSxIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS, -1, LoadMethod)
        Dim dSxPos As Double = FC.StressSxIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS, 1, LoadMethod)
        c.dSx = Max(Abs(dSxNeg), Abs(dSxPos))
        Dim dSyNeg As Double = FC.StressSyIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS, -1, LoadMethod)
        Dim dSyPos As Double = FC.StressSyIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS, 1, LoadMethod)
        c.dSy = Max(Abs(dSyNeg), Abs(dSyPos))
        ' The horizontal increase is made the same in x and y. Each direction already keeps the
        ' larger magnitude of its two one-sided sums, and both take the larger of those. Example:
        ' dSx 12 and dSy 18 both become 18.
        c.dSx = Max(c.dSx, c.dSy)
        c.dSy = c.dSx
        c.txy = FC.StressTxyIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS)
        c.tzx = FC.StressTzxIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS)
        c.tyz = FC.StressTyzIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, P, BottomEL, DS)
        ' dSv, dSx, dSy and the three shears must be set above before p and q can be formed.
        FC.SetPQCurrentStress(c)
        c.ptf = FC.FindFailurePt(c, True)
        ' With the bearing limit, the failure ordinate becomes the total vertical stress under the
        ' ultimate loads. This needs dsv_qBearingCap set first by SetQultVerticalStressConditions.
        If OptUseBearingLimit Then c.ptf.Y = c.sv + c.dsv_qBearingCap
        c.dZlocal = FC.ElementSettlement(c, c.dSv, DS.ProjectInfo, MySoils(c.SoilIndx), OptUseBearingLimit, qExpCorrectionMethod, qRatio, Soils)
    End Sub

    ''' <summary>
    ''' Stores the vertical stress increase under the ultimate loads. ElementSettlement uses it as
    ''' the bearing limit of the element.
    ''' </summary>
    Public Sub SetQultVerticalStressConditions(ByRef c As SimpleSoilCol, ByRef x As Double, ByRef y As Double, ByRef B As BoringHelpers.Boring, ByRef zSurface As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef Pult As List(Of SimplePointLoad), ByRef BottomEL As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FC As FootingSettlementCalculator,
                                               ByRef OptConsiderPosStress As Boolean, ByRef LoadMethod As Integer, OptConsiderDepthLim As Double, ByRef Zlim As Double, ByRef qADD As Double, ByRef qSlope As Double)
        c.dsv_qBearingCap = FC.StressSzIncreaseAtPoint(x, y, c.z, B, zSurface, MySoils, Pult, BottomEL, DS, OptConsiderPosStress, LoadMethod)
        ' OptConsiderDepthLim receives a Boolean from SettlementFromLoadList, and True converts to
        ' -1, so any True turns this on. Elevations fall with depth, so c.z < Zlim picks elements
        ' deeper than Zlim. The added stress grows linearly below it. Example: qSlope 150 and an
        ' element 0.5 below Zlim gives +75 plus qADD.
        If OptConsiderDepthLim <> 0 AndAlso c.z < Zlim Then
            c.dsv_qBearingCap += qADD + qSlope * (Zlim - c.z)
        End If
    End Sub

    ''' <summary>
    ''' DELTAZ is the target thickness of the soil column elements.
    ''' </summary>
    Public Class FootingSettlementCalculator
        Public DELTAZ As Double

        Public Sub New(ByRef MyDelta As Double)
            DELTAZ = MyDelta
        End Sub
        ''' <summary>
        ''' Builds the load–settlement curve up to the ultimate bearing pressure. Qfinal and DQ are
        ''' written back to the caller.
        ''' </summary>
        Public Function SetPQresponse(ByRef F As FootingModule.Footing,
                                      ByRef MyN As Integer,
                                      ByRef x As Double,
                                      ByRef y As Double,
                                      ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                      ByRef Qfinal As Double,
                                      ByRef DQ As Double,
                                      ByRef DS As SummaryTableBuilder.DesignSection,
                                      ByRef OptUseBearingLimit As Boolean,
                                      ByRef LoadMethod As Integer,
                                      qExpCorrectionMethod As Integer,
                                    Optional ByRef nMax As Integer = 20) As MOD_HelicalPileResults.PYresponse

            'set soil transition condition
            Dim tempUserCode As New SoilCodeDefaults.SoilCodeSet
            Dim UniqueID As Integer = DS.Return_UserCodeIndex()
            SoilCodeDefaults.Reset_SoilCode(tempUserCode)
            DS.Return_TempUserCode(MyN, UniqueID, tempUserCode)
            Dim B As New BoringHelpers.Boring(False)
            B = DS.BoringAtX(x, MyN, MySoils)

            Dim MyQ As MOD_HelicalPileResults.PYresponse 'This holds the settlement-load response ready to build 
            Dim ListQultPointLoads As New List(Of SimplePointLoad)
            ' TensDir also serves as the minimum point-load grid spacing in both directions.
            Dim TensDir As Double = 2
            If DS.ProjectInfo.UnitSystem > 1 Then TensDir = 1
            Dim WaterEL As Double = MODwater.Water_EL(MyN, F.CenterX, DS, -1)
            Dim uF As Double = MODwater.Water_UatXYZ(MyN, DS, x, F.BaseElevation, y, DS.ProjectInfo)

            Dim qult As Double = FootingPileAnalysis.PileGroupLoadCalculator.CalculateUltimateBearingCapacity(0, F, F.CenterX, F.CenterY, 0, B, tempUserCode, DS, TensDir, MySoils,
                                                        ModMain.SVE_BASE(MyN, x, F.BaseElevation, WaterEL, uF, DS.Stages(MyN), B, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False),
                                                        MOD_3D_Project.Project3D) 'use FS=1 to find Qult
            'now if the load method is point load, generate the list, adjust the loads
            'otherwise, use the plate load method
            Qfinal = qult
            ' This caps the number of steps at about nMax. Example: qult 300, nMax 20, DQ 10 gives
            ' DQ 15 and nQ 20.
            DQ = Max(Qfinal / nMax, DQ)
            ' Converting to Integer rounds to nearest, and at least 5 steps are kept.
            Dim nQ As Integer = Max(Qfinal / DQ, 5)
            ' Index 0 stays zero, so the curve starts at zero load and zero settlement.
            ReDim MyQ.P(nQ), MyQ.y(nQ)

            ' With qArea 1, each point load equals its cell area, so Pinit holds areas.
            ' AdjustPointLoads then turns a pressure into cell forces.
            ListQultPointLoads = GenerateListOfFootingPointLoads(F, 1, TensDir, TensDir, 5)
            ' A zero-area outline returns the zeroed arrays without any settlement.
            If ListQultPointLoads.Count = 0 Then Return MyQ

            'step 1 create the point load adjustment reference
            Dim Pinit(ListQultPointLoads.Count - 1) As Double
            For i As Integer = 0 To ListQultPointLoads.Count - 1
                Pinit(i) = ListQultPointLoads(i).P
            Next
            'Now Create the list that serves as an adjustment of each of the col element
            Dim ListColElementPointLoads As New List(Of SimplePointLoad)
            ' This is a second grid from the same call, so count and order match Pinit. It is
            ' scaled once to Qfinal and stays the ultimate-load set. ListQultPointLoads is
            ' rescaled every step and carries the current load.
            ListColElementPointLoads = GenerateListOfFootingPointLoads(F, 1, TensDir, TensDir, 5)
            'the list of point loads is now adjusted to the incremental Qfi
            AdjustPointLoads(ListColElementPointLoads, Pinit, Qfinal)
            'Set the correction factor, default is 3
            F.ReturnPlanArea(False, CountryLookup.Project3D)
            ' The exponent spaces the steps densely at low load.
            Dim nb As Double = 3
            Dim DoTrans As Boolean = False
            Dim Bwidth As Double = System.Math.Min(F.BaseWidthX, F.BaseWidthY)
            For i As Integer = 1 To nQ - 1
                ' Example with nQ 20: i = 10 gives 0.125 Qfinal, and i = 19 gives 0.857 Qfinal.
                ' qRatio is the same fraction.
                MyQ.P(i) = Qfinal * (i / nQ) ^ nb
                Dim qRatio As Double = (i / nQ) ^ nb
                'adjust the point load to the incremental load vector
                AdjustPointLoads(ListQultPointLoads, Pinit, MyQ.P(i))
                MyQ.y(i) = SettlementFromLoadList(MyN, x, y, B, MySoils, ListQultPointLoads, DS.ProjectInfo.Bottom, DS, tempUserCode, ListColElementPointLoads, OptUseBearingLimit, LoadMethod, DoTrans, F.BaseElevation, Bwidth, qult, qExpCorrectionMethod, qRatio)
            Next
            ' The last point sits at Qfinal with 100 times the previous settlement, closing the
            ' curve with a near-vertical tail. nQ of at least 5 keeps nQ - 1 valid.
            MyQ.y(nQ) = MyQ.y(nQ - 1) * 100
            MyQ.P(nQ) = Qfinal
            Return MyQ
        End Function
        Public Function SetLateralK(ByRef F As FootingModule.Footing, ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection) As Double
            'set soil transition condition
            Dim tempUserCode As New SoilCodeDefaults.SoilCodeSet
            Dim UniqueID As Integer = DS.Return_UserCodeIndex()
            SoilCodeDefaults.Reset_SoilCode(tempUserCode)
            DS.Return_TempUserCode(MyN, UniqueID, tempUserCode)
            Dim B As New BoringHelpers.Boring(False)
            B = DS.BoringAtX(x, MyN, MySoils)

            Dim MySL As EarthPressure.SoilLayer2 = ModMain.SoilAt_XYZ(MyN, x, F.BaseElevation, DS, B, MySoils, tempUserCode, True, False, False, False, MOD_3D_Project.Project3D)
            'now compute the modulus of sibgrade reaction from this layer
            Return 32 * (1 - MySL.PoissonRatio) * MySL.ElasticModulus / 2 / (1 + MySL.PoissonRatio) / (7 - 8 * MySL.PoissonRatio)

        End Function
        ''' <summary>
        ''' Covers the footing outline with rectangular cells, one point load per cell centre, each
        ''' carrying cell area times qArea.
        ''' </summary>
        Public Function GenerateListOfFootingPointLoads(ByRef F As FootingModule.Footing, ByRef qArea As Double, ByRef DXmin As Double, ByRef DYmin As Double, ByRef nMin As Integer) As List(Of SimplePointLoad)
            Dim ListPointLoads As New List(Of SimplePointLoad)
            Dim PX() As Double, PY() As Double
            F.GeneratePathPTS(PX, PY, True, False)
            ' A zero-area outline returns an empty list.
            If GeometryHelpers.Region_Area(PX, PY, True) = 0 Then Return ListPointLoads

            Dim Xmax, Xmin, Ymin, Ymax As Double
            GeometryHelpers.FindMaxMinOfArray(PX, Xmax, Xmin)
            GeometryHelpers.FindMaxMinOfArray(PY, Ymax, Ymin)

            'set the number of nodes consistant the delta
            Dim nX As Double = (Xmax - Xmin) / DXmin
            ' DX equals DXmin unless that gives fewer than nMin cells. Example: span 9, DXmin 2
            ' gives nX 4.5, so nX 5 and DX 1.8.
            Dim DX As Double = (Xmax - Xmin) / nX
            If nX < nMin Then
                nX = nMin
                DX = (Xmax - Xmin) / nX
            End If
            Dim nY As Double = (Ymax - Ymin) / DYmin
            Dim DY As Double = (Ymax - Ymin) / nY
            If nY < nMin Then
                nY = nMin
                DY = (Ymax - Ymin) / nY
            End If
            'Now generate each of the point loads
            Dim PointLoad As Double = (DX * DY) * qArea
            Dim A As Double = DX * DY
            Dim nP As Integer
            For xPt As Double = (Xmin + (DX / 2)) To (Xmax - DX / 2) Step DX
                Dim Pvals() As Double, Ok As Boolean
                Try
                    ' A failed intersection is treated as no crossing, and that column of cells is
                    ' skipped.
                    Ok = Inter_ClosedPath_MultiYatX(PX, PY, Pvals, xPt, True, True)
                Catch ex As Exception
                    Ok = False
                End Try
                If Ok = True Then
                    Dim N As Integer
                    Try
                        N = Pvals.GetUpperBound(0)
                    Catch ex As Exception
                        N = -1
                    End Try
                    ' At least two crossings are needed to form an inside stretch.
                    If N >= 1 Then
                        For i As Integer = 0 To N Step 2
                            Dim py0 As Double = Pvals(i) - (DY / 2)
                            ' Crossings are taken in pairs, top then bottom, and cells are laid
                            ' downward from half a cell inside the upper crossing.
                            For yPt As Double = py0 To (Pvals(i + 1) + (DY / 2)) Step -DY
                                nP += 1
                                Dim NewPL As New SimplePointLoad
                                NewPL.P = PointLoad
                                NewPL.x = xPt
                                NewPL.y = yPt
                                NewPL.z = F.BaseElevation
                                NewPL.A = A
                                NewPL.DX = DX
                                NewPL.DY = DY
                                ListPointLoads.Add(NewPL)
                            Next
                        Next
                    End If
                End If
            Next
            Return ListPointLoads
        End Function
        ''' <summary>
        ''' Returns the footing settlement at one load step for the column at x, y. P is the current
        ''' load set and Pult the ultimate one.
        ''' </summary>
        Public Function SettlementFromLoadList(ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef B As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef P As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                               ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef Pult As List(Of SimplePointLoad), ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, OptConsiderBelowInf As Boolean,
                                                ByRef Zfoot As Double, ByRef Bwidth As Double, ByRef qBearing As Double, OptCorrectionModeEXP As Integer, ByRef qBearRatio As Double) As Double
            'initialize the MySC with the soil column elements
            Dim OptOnlyPosQincrement As Boolean = True 'flag to indicate that only positive stress increments are considered in the model. false would add up both unloading and loading increments
            Dim YsurG As Double = ModMain.Y_SurfaceGeneral(MyN, x, DS)
            Dim MySC As New List(Of SimpleSoilCol)
            ' The column is rebuilt at every call, so no element state carries over between load
            ' steps.
            MySC = SetListOfSoilsColElements(MyN, x, y, B, BottomEL, DS, MySoils, tempUserCode)
            'set the qult vertical stress conditions at each of the soil elements
            Dim ConsiderDepthLimMax As Double = Zfoot - Bwidth 'depth limit for qexp to be added normalized by the footing dimension
            ' qADD is always zero here, so only the slope term adds to the limit.
            Dim qADD As Double = 0 * qBearing
            ' Bwidth must be nonzero.
            Dim qSlope As Double = qBearing / Bwidth
            ' This loop must finish before the increment loop, which reads dsv_qBearingCap.
            For i As Integer = 0 To MySC.Count - 1
                SetQultVerticalStressConditions(MySC(i), x, y, B, YsurG, MySoils, Pult, BottomEL, DS, Me, OptOnlyPosQincrement, LoadMethod, OptConsiderBelowInf, ConsiderDepthLimMax, qADD, qSlope)
            Next
            Dim Settlement As Double = 0
            Dim Deltas(MySC.Count - 1) As Double
            For i As Integer = 0 To MySC.Count - 1
                ' MySC(i) is a structure held in a List. Passing it ByRef makes VB copy it out and
                ' write it back after the call, so the fields set inside persist.
                SetSoilElemIncrement(MySC(i), x, y, B, YsurG, MySoils, P, BottomEL, DS, Me, OptUseBearingLimit, OptOnlyPosQincrement, LoadMethod, OptCorrectionModeEXP, qBearRatio, MySoils)
                ' Only compression adds up; an element that heaves contributes nothing.
                Settlement += Max(MySC(i).dZlocal, 0)
                Deltas(i) = MySC(i).dZlocal
            Next
            Return Settlement
        End Function
        Public Function ExpSoilModelCorrection(ByRef qRatio As Double) As Double
            ' Example: qRatio 0 gives 0.85, and qRatio 1 gives about 0.069.
            Return (0.85 * E ^ (-2.508 * qRatio))
        End Function
        Public Function ExpSoilModelCorrectionFE(ByRef qRatio As Double, ByRef cL As SimpleSoilCol, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As Double
            Dim expCorrect As Double = 1
            Dim rur As Double
            ' When E > 0 this equals the soil's rEur, since Eur = E * rEur.
            If cL.E > 0 Then rur = cL.Eur / cL.E Else rur = 3
            expCorrect = ExpSoilModel_FEadjust(cL.v, rur, qRatio)
            If (cL.PHIrad = 0) And (cL.c > 0) And (Soils(cL.SoilIndx).SoilType = MODsoils.SoilType.CLAY) Then
                ' For undrained cohesive elements the factor is scaled by 0.32 at zero load ratio,
                ' rising to 1.82 at a ratio of 1.
                expCorrect = (1.5 * qRatio + 0.3207) * expCorrect
            End If
            Return expCorrect
        End Function
        Private Function ExpSoilModel_FEadjust(ByRef v As Double, ByRef rUr As Double, ByRef qRatio As Double) As Double
            Dim frv As Double = ExpSoilModel_Frur3(v, qRatio) 'the coefficient of frur
            Dim a As Double = ExpSoilModel_aFErur(rUr, v)
            Dim constant As Double = ExpSoilModel_bFErur(rUr, v)
            ' The ratio is floored at 0.03 so Log never sees zero. The log term is floored at
            ' -0.1. Example: Log(0.03) is -3.51.
            Return (Max(a * Log(Max(qRatio, 0.03)), -0.1) + constant) * frv
        End Function
        Private Function ExpSoilModel_aFErur(ByRef rUr As Double, ByRef v As Double) As Double
            'equation to compute the moduius adjustment in exp model equations
            Dim AA As Double = -1.975 * (rUr ^ 2) + (16.025 * rUr) - 30.3
            Dim BB As Double = 1.1482 * (rUr ^ 2) - (9.311 * rUr) + 17.6
            Dim CC As Double = -0.2559 * rUr ^ 2 + (2.0717 * rUr) - 3.9114
            Return AA * v ^ 2 + BB * v + CC
        End Function
        Private Function ExpSoilModel_bFErur(ByRef rUr As Double, ByRef v As Double) As Double
            'equation to compute the moduius adjustment in exp model equations
            Dim AA As Double = 5.3343 * Log(rUr) - 5.8434
            Dim BB As Double = -2.95 * Log(rUr) + 3.2241
            ' Log(rUr) needs rUr > 0.
            Dim CC As Double = -0.0739 * rUr + 1.2144
            Return AA * v ^ 2 + BB * v + CC
        End Function
        Private Function ExpSoilModel_Frur3(ByRef v As Double, ByRef pRatio As Double) As Double
            'equation to obtain the inverse of the stress ratio adjustment factor for the moduls for exp soil mode
            Dim a As Double = ExpSoilModel_A3rur3(v)
            Dim b As Double = ExpSoilModel_B3rur3(v)
            Dim c As Double = ExpSoilModel_C3rur3(v)
            Dim Val As Double = a * pRatio ^ 2 + b * pRatio + c
            ' A zero quadratic returns 0, which zeroes the whole correction.
            If Val <> 0 Then Val = 1 / Val
            Return Val
        End Function
        Private Function ExpSoilModel_A3rur3(ByRef v As Double) As Double
            Return -29.41 * v ^ 2 + 11.589 * v - 3.5968
        End Function
        Private Function ExpSoilModel_B3rur3(ByRef v As Double) As Double
            Return 19.222 * v + 1.7153
        End Function
        Private Function ExpSoilModel_C3rur3(ByRef v As Double) As Double
            Return 34 * v ^ 2 - 17.638 * v + 3.9556
        End Function

        ''' <summary>
        ''' Elements cover every boring layer from EL(1) down, not only below the footing. The
        ''' stress routines give zero vertical increase to elements at or above the loads.
        ''' </summary>
        Public Function SetListOfSoilsColElements(ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef B As BoringHelpers.Boring, ByRef bottomEL As Double,
                                               ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As List(Of SimpleSoilCol)
            'Start from the footing bottom and write all the soil column elements
            Dim val As New List(Of SimpleSoilCol)
            Dim Zmax As Double
            Dim Ymin As Double
            Dim nL As Integer
            nL = B.Nlayers
            Ymin = Zmax - DELTAZ
            For i As Integer = 1 To nL - 1
                AddSoilColElementsToList(MyN, x, y, MySoils, val, B.EL(i), B.EL(i + 1), i, B, DS, tempUserCode)
            Next
            nL = B.Nlayers
            ' The last layer gets at least one unit of thickness even when bottomEL lies above its
            ' top.
            Ymin = Min(B.EL(nL) - 1, bottomEL)
            AddSoilColElementsToList(MyN, x, y, MySoils, val, B.EL(nL), Ymin, nL, B, DS, tempUserCode)
            Return val
        End Function
        Private Sub AddSoilColElementsToList(ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef val As List(Of SimpleSoilCol), ByRef EL1 As Double, ByRef EL2 As Double, ByRef iL As Integer,
                                             ByRef B As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet)
            Dim H As Double = EL1 - EL2
            If H > 0 Then
                ' Integer conversion rounds, and DELTAZ must be positive. Example: H 5 and DELTAZ
                ' 2 gives 2.5, rounded to 2, so DL is 2.5.
                Dim NN As Integer = H / DELTAZ
                NN = Max(NN, 1)
                Dim DL As Double = H / NN
                For i As Integer = 1 To NN
                    Dim Col As New SimpleSoilCol
                    Col.SoilIndx = B.Layers(iL).SoilTypeIndex
                    Col.zTop = EL1 - (i - 1) * DL
                    Col.zBot = Col.zTop - DL
                    Col.z = 0.5 * (Col.zBot + Col.zTop)
                    Col.DL = DL
                    Dim WaterEL As Double = MODwater.Water_EL(MyN, DS.Stages(MyN).WaterData, x)
                    Dim U As Double = MODwater.Water_UatXYZ(0, DS, x, Col.z, y, DS.ProjectInfo)
                    ' svo is taken at stage 0 and sv at stage MyN, so svPast is the initial stress
                    ' times the layer OCR.
                    Col.svo = ModMain.SVE_BASE(0, x, Col.z, WaterEL, U, DS.Stages(MyN), B, True, DS.ProjectInfo.UnitSystem, MySoils, DS, True)
                    Col.svPast = Col.svo * B.OCR(iL)
                    Col.u = MODwater.Water_UatXYZ(MyN, DS, x, Col.z, Col.y, DS.ProjectInfo)
                    Col.sv = ModMain.SVE_BASE(MyN, x, Col.z, WaterEL, Col.u, DS.Stages(MyN), B, True, DS.ProjectInfo.UnitSystem, MySoils, DS, True)
                    ' svMax keeps the larger of the past and current stress, so a stage that
                    ' raises the stress is treated as normally loaded.
                    Col.svMax = Max(Col.svPast, Col.sv)
                    Col.OCR = 1
                    Col.sh0 = Col.sv * B.Layers(iL).Ko
                    Col.p0 = 0.5 * (Col.sv + Col.sh0)
                    Col.q0 = 0.5 * Abs(Col.sv - Col.sh0)
                    ' sv must be set first, because stress-dependent models use it.
                    SetSoilColE(Col, MySoils(Col.SoilIndx), Col.sv)
                    ' OCR is measured against the current stress and stays 1 when sv <= 0.
                    If Col.sv > 0 Then Col.OCR = Col.svMax / Col.sv
                    'now set the soil parameters from the boring a point that matters maybe...
                    Dim MySL As EarthPressure.SoilLayer2 = ModMain.SoilAt_Stage(DS.Stages(MyN), B, tempUserCode, True, False, MySoils(Col.SoilIndx))
                    Col.PHIrad = MySL.FrictionAngle
                    Col.c = MySL.Cohesion * DS.ProjectInfo.ConvC
                    Col.v = MySL.PoissonRatio
                    val.Add(Col)
                Next
            End If
        End Sub
        Public Function StressSzIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                ByRef DS As SummaryTableBuilder.DesignSection, ConsiderOnlyPositiveIncrement As Boolean, LoadMethod As Integer) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double = 0

            Select Case LoadMethod
                Case 0
                    For Each aP As SimplePointLoad In PL
                        ' Only loads above the point contribute. Points outside the boring, where
                        ' L < 1, get none.
                        If aP.z > z Then
                            Dim L As Integer = B.LayerIndexAtEL(z)
                            If L >= 1 Then
                                Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                Dim ApAtPt, SigDef As Double
                                ' The rectangle solution takes the cell pressure, force divided by
                                ' area.
                                ApAtPt = aP.P / aP.A
                                SigDef = ElasticityEquations.Rect_Load_Sz3D(ApAtPt, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y)
                                TotalSigmaDef += SigDef
                            End If
                        End If
                    Next
                Case 1
                    For Each aP As SimplePointLoad In PL
                        If aP.z > z Then
                            Dim L As Integer = B.LayerIndexAtEL(z)
                            If L >= 1 Then
                                Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sz_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, 0)
                                ' Clipping is applied per load and only for the point-load method.
                                If ConsiderOnlyPositiveIncrement Then SigDef = Max(SigDef, 0)
                                TotalSigmaDef += SigDef
                            End If
                        End If
                    Next
            End Select

            Return TotalSigmaDef
        End Function

        Public Function StressSxIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                     ByRef DS As SummaryTableBuilder.DesignSection, ConsiderDirection As Integer, ByRef METHOD As Integer) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double
            Select Case METHOD
                Case 0
                    If ConsiderDirection = 0 Then
                        For Each aP As SimplePointLoad In PL
                            Dim L As Integer = B.LayerIndexAtEL(z)
                            If L >= 1 Then
                                Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                Dim SigDef As Double = ElasticityEquations.Rect_Load_Sx3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                TotalSigmaDef += SigDef
                            End If
                        Next
                    ElseIf ConsiderDirection < 0 Then
                        For Each aP As SimplePointLoad In PL
                            ' One-sided sums: loads whose cell starts at or left of x for the
                            ' negative side, and cells ending at or right of x for the positive
                            ' side.
                            If aP.z > z And (aP.x - 0.5 * aP.DX <= x) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                    Dim SigDef As Double = ElasticityEquations.Rect_Load_Sx3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    ElseIf ConsiderDirection > 0 Then

                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.x + aP.DX * 0.5 >= x) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                    Dim SigDef As Double = ElasticityEquations.Rect_Load_Sx3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    End If
                Case 1
                    If ConsiderDirection = 0 Then
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio

                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, 0)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    ElseIf ConsiderDirection < 0 Then
                        'only include load with x <= than point load
                        For Each aP As SimplePointLoad In PL
                            ' The point-load method splits the sides by load centre, not cell
                            ' edge.
                            If aP.z > z And (aP.x <= x) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio

                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, 0)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    Else
                        'only include load with x >= than point load
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.x >= x) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio

                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, 0)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    End If
            End Select
            Return TotalSigmaDef
        End Function
        Public Function StressSyIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                     ByRef DS As SummaryTableBuilder.DesignSection, ByRef ConsiderDirection As Integer, ByRef METHOD As Integer) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double

            Select Case METHOD
                Case 0
                    If ConsiderDirection = 0 Then
                        For Each aP As SimplePointLoad In PL
                            Dim L As Integer = B.LayerIndexAtEL(z)
                            If L >= 1 Then
                                Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                Dim SigDef As Double = ElasticityEquations.Rect_Load_Sy3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                TotalSigmaDef += SigDef
                            End If
                        Next
                    ElseIf ConsiderDirection < 0 Then
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.y - 0.5 * aP.DY <= y) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                    Dim SigDef As Double = ElasticityEquations.Rect_Load_Sy3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    ElseIf ConsiderDirection > 0 Then
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.y + aP.DY * 0.5 >= y) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                    Dim SigDef As Double = ElasticityEquations.Rect_Load_Sy3D(aP.P, aP.z - z, aP.DX, aP.DY, aP.x, aP.y, x, y, True)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    End If
                Case 1
                    If ConsiderDirection = 0 Then
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio

                                    ' The x solution is reused for y by swapping x with y and
                                    ' rotating by PI/2.
                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.y, aP.x, aP.z, y, x, z, nu, PI / 2)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    ElseIf ConsiderDirection < 0 Then
                        'only include load with y <= than point load
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.y <= y) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio

                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.y, aP.x, aP.z, y, x, z, nu, PI / 2)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    Else
                        'only include load with y >= than point load
                        For Each aP As SimplePointLoad In PL
                            If aP.z > z And (aP.y >= y) Then
                                Dim L As Integer = B.LayerIndexAtEL(z)
                                If L >= 1 Then
                                    Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                                    Dim nu As Double = MySoils(SolIndx).PoissonRatio
                                    Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Sx_3D(aP.P, Zsur, aP.y, aP.x, aP.z, y, x, z, nu, PI / 2)
                                    TotalSigmaDef += SigDef
                                End If
                            End If
                        Next
                    End If
            End Select
            Return TotalSigmaDef
        End Function
        Public Function StressTxyIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                     ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                     ByRef DS As SummaryTableBuilder.DesignSection) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double
            For Each aP As SimplePointLoad In PL
                If aP.z > z Then
                    Dim L As Integer = B.LayerIndexAtEL(z)
                    If L >= 1 Then
                        Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                        Dim nu As Double = MySoils(SolIndx).PoissonRatio
                        Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Txy_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, PI / 2)
                        TotalSigmaDef += SigDef
                    End If
                End If
            Next

            Return TotalSigmaDef
        End Function
        Public Function StressTyzIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                 ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                 ByRef DS As SummaryTableBuilder.DesignSection) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double
            For Each aP As SimplePointLoad In PL
                If aP.z > z Then
                    Dim L As Integer = B.LayerIndexAtEL(z)
                    If L >= 1 Then
                        Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                        Dim nu As Double = MySoils(SolIndx).PoissonRatio
                        Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Tyz_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, PI / 2)
                        TotalSigmaDef += SigDef
                    End If
                End If
            Next

            Return TotalSigmaDef
        End Function
        Public Function StressTzxIncreaseAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef B As BoringHelpers.Boring, ByRef Zsur As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                 ByRef PL As List(Of SimplePointLoad), ByRef BottomEL As Double,
                                                 ByRef DS As SummaryTableBuilder.DesignSection) As Double
            'calculates the total stress def change at a given x, y and z given a load matrix.
            'a soil modulus is interpolater fromthe column MySoilsCol
            If PL Is Nothing Then Return 0
            If PL.Count = 0 Then Return 0
            Dim TotalSigmaDef As Double
            For Each aP As SimplePointLoad In PL
                If aP.z > z Then
                    Dim L As Integer = B.LayerIndexAtEL(z)
                    If L >= 1 Then
                        Dim SolIndx As Integer = B.Layers(L).SoilTypeIndex
                        Dim nu As Double = MySoils(SolIndx).PoissonRatio
                        Dim SigDef As Double = ElasticityEquations.Point_Load_Mindlin_Tzx_3D(aP.P, Zsur, aP.x, aP.y, aP.z, x, y, z, nu, PI / 2)
                        TotalSigmaDef += SigDef
                    End If
                End If
            Next

            Return TotalSigmaDef
        End Function
        ''' <summary>
        ''' Compression of one element under the vertical increment DQZ. Tension returns 0; stresses
        ''' within the past maximum use Eur; stresses beyond it use E or the hyperbolic model.
        ''' </summary>
        Public Function ElementSettlement(ByRef c As SimpleSoilCol, ByRef DQZ As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySL As EarthPressure.SoilLayer2,
                                          ByRef OptUseBearingLim As Boolean, ByRef OptExpAdjustMethod As Integer, ByRef qRatio As Double, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As Double
            Dim SigSum As Double = c.sv + DQZ
            If SigSum < 0 Then
                Return 0
            ElseIf SigSum <= c.svPast Then
                'should be on the reload-unload stage. So the modulus is E.unload
                Dim SettUnLoading As Double = DeltaElastic(c, c.Eur, DQZ, MyI)
                If (OptUseBearingLim) Then
                    ' Past the bearing cap the stiffness drops to 1% of Eur.
                    If SigSum > (c.sv + c.dsv_qBearingCap) Then
                        'we are impling that there is a load in excess of the qbearing on the footing. We sum up two different stress excursions
                        'the one that falls under the limit is the unload reload curve with Eur
                        Dim SettEquivalentQbearingLimit As Double = DeltaElastic(c, c.Eur, c.sv + c.dsv_qBearingCap - c.sv, MyI)
                        'the load in excess of the limit adds settlement using the virgin modulus (arbitrarily set to 1% of Eur)
                        SettUnLoading = SettEquivalentQbearingLimit + DeltaElastic(c, c.Eur * 0.01, DQZ - c.dsv_qBearingCap, MyI)
                    End If
                End If
                'add the adjusted soil E factor for elasticitt using the secant modulus stress history prior to today
                SettUnLoading *= ElasticMC_poissonCalibration(c.v)
                Return SettUnLoading
            Else
                'portion of qult that has not occured yet in the past is caluclated with the Eur modulus (only if ocr>1)
                Dim SettaEurNoMaxStress As Double = DeltaElastic(c, c.Eur, Max(c.svPast - c.svo, 0), MyI)
                'portion of qult that occured is claculated with either the strai
                Dim DqBeyondHistory As Double = SigSum - c.svPast
                'add the adjusted soil E factor for elasticitt using the secant modulus stress history prior to today
                SettaEurNoMaxStress *= ElasticMC_poissonCalibration(c.v)
                'final part of the consolidation is via the Es calibrated modulus
                Dim ElasticSettlement As Double
                If MySL.Model = MODsoils.SoilModels.Elastic Then
                    'use the elastic muddulus and the virgin to model the soil behaviour
                    ElasticSettlement = DeltaElastic(c, c.E, DqBeyondHistory, MyI)
                    'If the footing has reached the bearing restistance, readjust the E to a constant E0 that is a fraction of Eo of the soil column
                    If OptUseBearingLim Then
                        'we are imposing that there is a load in excess of the qbearing on the footing. We sum up two different stress excursions
                        'the one that falls under the limit is the unload reload curve with Eo
                        'note that we remove the previously used qult already consumed
                        If SigSum > (c.sv + c.dsv_qBearingCap) Then
                            Dim SettEquivalentQbearingLimit As Double = DeltaElastic(c, c.E, c.sv + c.dsv_qBearingCap - c.svPast, MyI)
                            'the load in excess of the limit adds settlement using the percentage of E (an estimate of the E unloading state, An arbitrary  factor set to E.unload
                            ElasticSettlement = SettEquivalentQbearingLimit + DeltaElastic(c, c.E * 0.01, SigSum - (c.sv + c.dsv_qBearingCap), MyI)
                        End If
                    End If
                    ElasticSettlement *= ElasticMC_poissonCalibration(c.v)
                Else
                    'the exponential is not corerctly calibrated if a non linear analysis is used
                    'use the exponential modulus and equations to model the soil response current stress with initial OCR
                    '1st. consider the reload needed to recorver to the previous total past stress limit
                    'only if reload is made relevant, if the stress does not exeed the past conditions, the delta q is ctually zero hence delta strain
                    'would be exactly zero.
                    If OptUseBearingLim Then
                        'we arre imposing the bearing capacity on the footing. the settlement occurs past the footing limit
                        'but we must note that it is the plate settlement that needs working in the model.
                        'of course the actual quleti is only a portion of the sv+dSv. So, we set the current stress to the applied
                        'base stress plus the excursion for Dqult only. Remember that the footing settlement is the result from the bearing limit
                        'reached. The current stress limit is located thus at c.q=c.sv+Dq base
                        Dim newQ1 As Double = c.sv + c.dSv
                        ' Under the bearing option ptf.Y is sv + dsv_qBearingCap, so strain
                        ' reaches the 0.99 cap as dSv approaches dsv_qBearingCap. Strain is
                        ' measured from svMax.
                        ElasticSettlement = HyperBolicStrain(newQ1, c, c.svMax) * c.DL * MyI.ConvLD
                    Else
                        ' Start the path halfway through the overconsolidation excursion. Example:
                        ' q0 40, svMax 150, svo 100 gives 65.
                        Dim qo As Double = c.q0 + Max(c.svMax - c.svo, 0) / 2
                        ' c.q must be set by SetPQCurrentStress first.
                        ElasticSettlement = HyperBolicStrain(c.q, c, qo) * c.DL * MyI.ConvLD
                    End If
                    ElasticSettlement = ElasticSettlement
                    If OptExpAdjustMethod > 0 Then ElasticSettlement *= ExpSoilModelCorrectionFE(qRatio, c, Soils)
                End If
                'compute the final settlement stage complete the settlement due to excess of past strress
                Return SettaEurNoMaxStress + ElasticSettlement
            End If
        End Function
        ''' <summary>
        ''' A zero or negative modulus gives no settlement rather than a division by zero. Example:
        ''' q 50, DL 0.5, E 5000 gives 0.005 times ConvLD.
        ''' </summary>
        Public Function DeltaElastic(ByRef c As SimpleSoilCol, ByRef E As Double, ByRef q As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            If E > 0 Then
                Return q * c.DL / E * MyI.ConvLD
            Else
                Return 0
            End If
        End Function
        Public Function ElasticMC_poissonCalibration(ByRef v As Double) As Double
            'adjust the elastic modulus of the mohr coulomb model tro be Eur(2original from formulations (based on Cheng 2008
            Return -74.691 * v ^ 4 + 99.759 * v ^ 3 - 49.744 * v ^ 2 + +9.0537 * v + 0.5954
        End Function
        Public Sub SetSoilColE(ByRef c As SimpleSoilCol, ByRef MySoil As EarthPressure.SoilLayer2, ByRef sv As Double)
            'compute and set the Youngs modulus E based on the constitutive model
            Select Case MySoil.Model
                Case MODsoils.SoilModels.Elastic
                    c.E = MySoil.ElasticModulus
                Case Is >= 1
                    ' Example: E 10000, sv 200, Pref 100, m 0.5 gives 14142.
                    c.E = MySoil.ElasticModulus * (Abs(sv) / MySoil.Pref) ^ MySoil.ModulusExponent
            End Select
            ' Models matched by neither case leave c.E unchanged, which is 0 for a new element, so
            ' Eur is 0 too.
            c.Eur = c.E * MySoil.EurRatio
        End Sub
        Public Sub AdjustPointLoads(ByRef P As List(Of SimplePointLoad), ByRef Pinit() As Double, ByRef q As Double)
            For i As Integer = 0 To P.Count - 1
                'each point load is set to adjust to the current incremental load q
                AdjustPointLoad(P(i), Pinit(i), q)
            Next
        End Sub
        Public Sub AdjustPointLoad(ByRef P As SimplePointLoad, ByRef Pinit As Double, ByRef q As Double)
            P.P = q * Pinit
        End Sub
        Public Shared Function CircleAtYzeroXcenter(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double
            ' Equal x would divide by zero, so x1 is returned.
            If x1 = x2 Then Return x1
            ' Centre on the horizontal axis of the circle through both points, from equal
            ' distances to each. Example: (3,4) and (5,0) give 0, radius 5.
            Return 0.5 * (x1 ^ 2 + y1 ^ 2 - x2 ^ 2 - y2 ^ 2) / (x1 - x2)
        End Function
        Public Sub SetPQCurrentStress(ByRef c As SimpleSoilCol)
            'generates the PQ circle for the current soil column elements current stress status.
            'The element corresponds to the condition after the load was incremented.
            Dim rzx As Double = (c.txy ^ 2 + c.tzx ^ 2) ^ 0.5
            Dim rzy As Double = (c.tyz ^ 2 + c.txy ^ 2) ^ 0.5
            Dim ryx As Double = (c.tyz ^ 2 + c.tzx ^ 2) ^ 0.5

            Dim qzx As Double = CircleAtYzeroXcenter(c.sv + c.dSv, ryx, c.sh0 + Abs(c.dSx), rzx)
            Dim qzy As Double = CircleAtYzeroXcenter(c.sv + c.dSv, ryx, c.sh0 + Abs(c.dSy), rzy)
            Dim rCirc1 As Double = Sqrt(rzx ^ 2 + Abs(c.sh0 + Abs(c.dSx) - qzx) ^ 2)
            Dim rCirc2 As Double = Sqrt(rzy ^ 2 + Abs(c.sh0 + Abs(c.dSy) - qzy) ^ 2)
            ' The larger of the two circles is kept as the governing stress point.
            If rCirc1 >= rCirc2 Then
                c.p = qzx
                c.q = rCirc1
            Else
                c.p = qzy
                c.q = rCirc2
            End If
        End Sub
        Public Function FindFailurePt(ByRef c As SimpleSoilCol, ByRef UseABS As Boolean) As GraphDrawing2.DataPoint
            'get the mohr circle and find the YY of the failure plane conditions
            'First find the slope
            'y=m(x-x0)+y0
            Dim FailurePt As GraphDrawing2.DataPoint
            'special case when condition is near point p, then just use the surface Qcondition Ct
            If c.p = c.p0 Then
                FailurePt.X = c.p
                FailurePt.Y = qf(c.p, c.PHIrad, c.c)
            Else
                Dim m As Double = (c.q - c.q0) / (c.p - c.p0)
                ' Any nonzero slope counts as True; a flat path also falls back to the envelope at
                ' p.
                If m Then
                    Dim Sinphy As Double = Sin(c.PHIrad)
                    ' R is c cos(phi), the envelope intercept at p = 0, matching qf.
                    Dim R As Double = c.c * Sqrt(1 - Sinphy ^ 2)
                    GeometryHelpers.LinesInfiniteIntersect(0, R, Sinphy, False, c.p0, c.q0, m, FailurePt.X, FailurePt.Y)
                Else
                    FailurePt.X = c.p
                    FailurePt.Y = qf(c.p, c.PHIrad, c.c)
                End If
            End If
            If UseABS Then FailurePt.Y = Abs(FailurePt.Y)
            Return FailurePt
        End Function
        Public Function qf(ByRef p As Double, ByRef PHIrad As Double, ByRef c As Double)
            Dim SPHI As Double = Sin(PHIrad)
            ' Example: p 100, phi 30 degrees, c 10 gives 58.66.
            Return p * SPHI + c * (1 - SPHI ^ 2) ^ 0.5
        End Function
        Public Function HyperBolicStrain(ByRef q1 As Double, ByRef c As SimpleSoilCol) As Double
            'returns the strain at the specified qo using the current initial Eo and hyperbolic soil column elemeny
            'first we define the q1 limit to just below the failure mohr circle point
            'then a large deltaStrain is added
            Dim lastQ As Double = Min(q1, 0.9999 * c.ptf.Y)
            Dim Eo As Double = 2 * c.E
            Dim StrainLastq0 As Double = HyperbolickBasicStrainEq(c.q0, Eo, c.ptf.Y)
            Return HyperbolickBasicStrainEq(lastQ, Eo, c.ptf.Y) - StrainLastq0
        End Function
        Public Function HyperBolicStrain(ByRef q1 As Double, ByRef c As SimpleSoilCol, ByRef q0 As Double) As Double
            'returns the strain at the specified qo using the current initial Eo and hyperbolic soil column elemeny
            'first we define the q1 limit to just below the failure mohr circle point
            'then a large deltaStrain is added
            Dim lastQ As Double = Min(q1, 0.99 * c.ptf.Y)
            Dim Eo As Double = 2 * c.E
            Dim StrainLastq0 As Double = HyperbolickBasicStrainEq(q0, Eo, c.ptf.Y)
            Return HyperbolickBasicStrainEq(lastQ, Eo, c.ptf.Y) - StrainLastq0
        End Function
        Public Function HyperbolickBasicStrainEq(ByRef q As Double, ByRef Eo As Double, ByRef qf As Double)
            ' Hyperbolic strain, with initial slope 1/Eo. Example: qf 100, Eo 2000: q 50 gives
            ' 0.05, and q 99 gives 4.95.
            Return q / (Eo * (1 - q / qf))
        End Function
    End Class

    ''' <summary>
    ''' A force P over a DX by DY cell of area A, centred at x, y and acting at elevation z.
    ''' </summary>
    Public Structure SimplePointLoad
        Public x As Double
        Public y As Double
        Public z As Double
        Public P As Double
        Public A As Double
        Public DX As Double
        Public DY As Double
        Public zSurface As Double
    End Structure
    ''' <summary>
    ''' A value type: copies taken from a List do not write back unless passed ByRef. zTop is above
    ''' zBot, and elevations fall with depth.
    ''' </summary>
    Public Structure SimpleSoilCol
        Public svo As Double
        Public svPast As Double 'past stress
        Public svMax As Double
        Public Eo As Double
        Public OCR As Double
        Public SoilIndx As Integer

        Public sv As Double
        Public sh0 As Double
        Public u As Double
        Public z As Double
        Public zTop As Double
        Public zBot As Double
        Public DL As Double
        Public y As Double
        Public x As Double
        Public dZlocal As Double
        Public dZ As Double
        Public dSv As Double
        Public dSx As Double
        Public dSy As Double
        Public E As Double
        Public txy As Double
        Public tyz As Double
        Public tzx As Double
        Public Eur As Double
        Public p0 As Double
        Public q0 As Double
        Public p As Double
        Public q As Double
        Public mqX As Double
        Public mqY As Double
        Public ptf As GraphDrawing2.DataPoint
        Public PHIrad As Double
        Public c As Double
        Public v As Double
        Public dsv_qBearingCap As Double
    End Structure

End Module
