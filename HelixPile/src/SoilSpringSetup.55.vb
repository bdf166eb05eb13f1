Option Explicit On

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Works out the wedge force for each wall node on one side, turns those forces into spring
    ''' pressures for StageIndex, and writes them into the springs of pSolver. Side =
    ''' BinaryResources.GetInt(0) runs the right-side search and Side = -1 runs the left-side
    ''' search. Later steps pick active springs when Side &lt;= BinaryResources.GetInt(1) and
    ''' passive springs otherwise. v1stTimeCal is ByRef: it changes how each node's search bracket
    ''' is placed, it can end the outer loop, and it can be reassigned here, so the caller sees the
    ''' new value.
    ''' </summary>
    Public Sub Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson(ByVal StageIndex As Integer, ByVal Side As Integer, ByRef pSolver As WallAnalysis.WallSolver, ByRef pOptions As FlowBoundaryHelpers.AnalysisOptions, ByRef pStage As StageListHelpers.StageSettings, ByRef pReferenceStage As StageListHelpers.StageSettings, ByRef pBoring As BoringHelpers.Boring, ByVal phyOrDrive As Boolean, ByRef Ka() As Double, ByRef iCalcCount As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef pSection As SummaryTableBuilder.DesignSection, ByRef v1stTimeCal As Boolean, ByRef textbox_i As TextBox, ByRef bSmoothActiveProfileDistributions As Boolean, ByRef pbeam As WallAnalysis.RetainingWall, ByRef pLog As FileUtilities.LogFile, ByRef pProject As CountryLookup.ProjectModel, ByRef iMatMesh As Integer, ByRef iMatTendon As Integer, Optional ByVal bNewLine As Boolean = False, Optional ByVal bDCeph00 As Boolean = False)
        ' Carries a wedge position from one node to the next. The left-side search stores the
        ' bracket midpoint here and then xBest, and both searches read it to place and widen the
        ' next node's bracket.
        Dim xPrevious As Double
        Dim wlLeft As Double
        Dim wlRight As Double
        Dim groundX() As Double
        Dim groundY() As Double
        Dim extraForceLeft As Double
        Dim extraForceRight As Double

        Dim nodeCount As Integer
        Dim i As Integer
        Dim dTemp As Double
        Dim surfaceY As Double
        Dim reportValue As Double
        Dim dSpan As Double
        Dim iTop As Integer
        Dim offsetNear As Double
        Dim offsetFar As Double
        ' Largest wedge force found at each node. Every later step reads it: the drop removal, the
        ' jump detection, the scaling to sumForce, and the incremental distribution.
        Dim Pmax() As Double
        ' Counts the evaluations in a row that did not beat fPrevious. It is reset to
        ' BinaryResources.GetInt(1) whenever a better value appears, and reaching
        ' BinaryResources.GetInt(21) can end the quadratic search.
        Dim nNoImprove As Integer
        Dim ratioMin As Double
        Dim ratioMax As Double
        ' ratioMinStart and ratioMaxStart keep the ratios as first read. When v1stTimeCal is
        ' False, each node restarts from them, so widening the range for one node does not carry
        ' over to the next.
        Dim ratioMinStart As Double
        Dim ratioMaxStart As Double
        Dim bWedgeFlag As Boolean
        Dim searchSettings As SlopeStability2.SlopeSearchSettings
        Dim limitMin As Double
        Dim limitMax As Double
        Dim analyzer As WallAnalysis2.ActiveSurfaceAnalyzer
        ' Running force from the Rankine-form pressures, built node by node from the top of the
        ' loop. It is compared against Pmax to scale the pressures and to decide whether the outer
        ' loop repeats.
        Dim sumForce() As Double
        Dim paTop() As Double
        Dim paBottom() As Double
        ' paTopAdj and paBottomAdj are the pressures actually sent to the springs. They start
        ' equal to paTop/paBottom or come from a second pass with the solver's pore pressure, and
        ' the jump step may raise them.
        Dim paTopAdj() As Double
        Dim paBottomAdj() As Double
        ' Stage copy holding two-point ground surfaces. SurfaceCalculations.SVE works on this copy
        ' instead of on the full surface profiles of pStage.
        Dim tmpStage As StageListHelpers.StageSettings
        Dim kaTop() As Double
        Dim kaBottom() As Double
        Dim sigmaV() As Double
        ' jumpIndices and jumpForces list, in node order, the nodes where both adjusted pressures
        ' were at the base value while the wedge force was already positive, and the force step
        ' assigned at each such node.
        Dim jumpIndices As List(Of Integer)
        Dim jumpForces As List(Of Double)
        ' Multiplier on the at-rest (AtRestV) or ResultsRa pressure. Above that limit, the
        ' incremental distribution spreads the first wedge force over a longer height instead of
        ' loading one segment.
        Dim limitFactor As Double
        Dim msg As String
        Dim parts() As String

        'Wedge search
        Dim xCenter As Double
        Dim xLeft As Double
        Dim xRight As Double
        Dim fLeft As Double
        Dim fRight As Double
        Dim iter As Integer
        Dim xMin As Double
        Dim xMax As Double
        Dim tolerance As Double
        Dim fPrevious As Double
        Dim fFirst As Double
        Dim iNode As Integer
        Dim fCenter As Double
        Dim derivative As Double
        Dim xNew As Double
        Dim xBest As Double

        'Pressure distribution
        Dim gammaW As Double
        Dim porePressure As Double
        Dim deltaForce As Double
        Dim dz As Double
        Dim sigmaBack As Double
        Dim surfaceEL As Double
        Dim iSurface As Integer
        Dim iFirstPositive As Integer
        Dim iStartNode As Integer
        Dim iDistStart As Integer
        Dim iLastSmooth As Integer
        Dim iLastNode As Integer
        Dim iJump As Integer
        Dim pressure As Double
        Dim warning As String
        Dim iText As Integer

        ' Each pass repeats the whole calculation. The loop ends at the check near its bottom
        ' unless v1stTimeCal is set and the deepest Pmax is below BinaryResources.GetDouble(2)
        ' times the deepest sumForce; only in that case is a warning raised and a new pass run.
        Do
            nodeCount = pSolver.NodeCount()
            ' Sized from the solver's current node count on every pass, so the previous pass's
            ' forces never leak into the new one.
            Pmax = New Double(nodeCount + BinaryResources.GetInt(0) - 1) {}
            ratioMin = pStage.WedgeSettingsData.MinRatio
            ratioMax = pStage.WedgeSettingsData.MaxRatio
            ' A minimum ratio equal to BinaryResources.GetDouble(8) is treated as unset and
            ' replaced by BinaryResources.GetDouble(234).
            If ratioMin = BinaryResources.GetDouble(8) Then
                ratioMin = BinaryResources.GetDouble(234)
            End If
            ' Keeps the bracket from inverting: if the stage's maximum ratio is below the minimum,
            ' both offsets are later computed from the same ratio.
            ratioMax = Math.Max(ratioMax, ratioMin)

            If pLog IsNot Nothing Then
                msg = TextDecoder.Decode("", 57458)
                pLog.WriteMSG(msg)
            End If

            ' wlLeft and wlRight are assigned nowhere else in this method. The water levels used
            ' by the SVE calls and ActiveP_LevelGround are whatever this call leaves in them.
            pStage.GetLeftRightWaterElev(wlLeft, wlRight, pSolver.RES.x)
            bWedgeFlag = BinaryResources.GetInt(1) <> 0
            ' Snapshot taken after the defaulting and ordering above, so a per-node reset returns
            ' to the corrected range and not to the raw stage values.
            ratioMinStart = ratioMin
            ratioMaxStart = ratioMax

            searchSettings = New SlopeStability2.SlopeSearchSettings()
            ' Both branches set all four AUTO limits to the same value,
            ' BinaryResources.GetDouble(8). Only the order of assignment depends on Side.
            If Side <= BinaryResources.GetInt(1) Then
                searchSettings.AUTO_XLmin = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XLmax = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XRmax = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XRmin = BinaryResources.GetDouble(8)
            Else
                searchSettings.AUTO_XLmax = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XLmin = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XRmin = BinaryResources.GetDouble(8)
                searchSettings.AUTO_XRmax = BinaryResources.GetDouble(8)
            End If

            SlopeAnalysis_SetGround:
            ' The groundX/groundY arrays filled here go unchanged into every wedge evaluation of
            ' both searches.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(StageIndex, pSection, groundX, groundY, BinaryResources.GetInt(0) <> 0)
            analyzer = New WallAnalysis2.ActiveSurfaceAnalyzer()
            analyzer.SetOutOfPlane3Dlimits(StageIndex, pSection.Walls(BinaryResources.GetInt(1)).MyWall, pSection, searchSettings, pProject)
            ' The analyzer's BottomElevation and CenterY become limitMin and limitMax. They are
            ' passed unchanged to every RightWedgeActiveCFS and LeftWedgeActiveCFS call.
            limitMin = analyzer.BottomElevation
            limitMax = analyzer.CenterY
            searchSettings.AUTO_Use = BinaryResources.GetInt(0) <> 0
            searchSettings.Type = BinaryResources.GetInt(0)

            'Right side wedges
            If Side = BinaryResources.GetInt(0) Then
                ' iTop is the node at the elevation of the first point of the right ground
                ' surface. It is raised to at least BinaryResources.GetInt(1) so that the
                ' following loops and the EL(iTop) lookups stay inside the arrays.
                iTop = WallDesign.Find_iAtEL(pSolver, pStage.RightSurface(BinaryResources.GetInt(1)).Y)
                iTop = Math.Max(iTop, BinaryResources.GetInt(1))
                ' Nodes down to iTop get the base force value. No wedge is searched there; the
                ' searches start at the node after iTop in the loop's step.
                For i = BinaryResources.GetInt(1) To iTop Step BinaryResources.GetInt(0)
                    Pmax(i) = BinaryResources.GetDouble(8)
                Next
                If iTop < pSolver.NodeCount() Then
                    For i = iTop + BinaryResources.GetInt(0) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        ' With v1stTimeCal False, every node starts from the stored ratio range.
                        ' With it True, a range widened for an earlier node stays in force for the
                        ' later ones.
                        If Not v1stTimeCal Then
                            ratioMin = ratioMinStart
                            ratioMax = ratioMaxStart
                        End If
                        ' Repeats the search for this node. It leaves at the ExtendSearch check;
                        ' otherwise the ratios are widened and the bracket is rebuilt from them on
                        ' the next pass.
                        Do
                            nNoImprove = BinaryResources.GetInt(1)
                            Pmax(i) = BinaryResources.GetDouble(8)
                            reportValue = BinaryResources.GetDouble(8)
                            ' Initial span: the smaller of BinaryResources.GetDouble(1) and a
                            ' multiple of the elevation difference between iTop and node i.
                            dSpan = Math.Min(BinaryResources.GetDouble(1), BinaryResources.GetDouble(456) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)))
                            ' The near and far offsets grow in proportion to the elevation
                            ' difference to iTop. Each is the ratio times the tangent of
                            ' BinaryResources.GetDouble(231) less phi over
                            ' BinaryResources.GetDouble(11). Example: a difference of 4, ratios 1
                            ' and 3, and a tangent of 0.5 give offsets 2 and 6.
                            offsetNear = (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * ratioMin * Math.Tan(BinaryResources.GetDouble(231) - pSolver.PassiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                            offsetFar = (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * ratioMax * Math.Tan(BinaryResources.GetDouble(231) - pSolver.PassiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                            ' Past node BinaryResources.GetInt(16), the far limit is kept at least
                            ' BinaryResources.GetDouble(52) times xPrevious, so the bracket
                            ' reaches the earlier node's wedge position.
                            If i > BinaryResources.GetInt(16) Then
                                offsetFar = Math.Max(offsetFar, xPrevious * BinaryResources.GetDouble(52))
                            End If
                            ' When v1stTimeCal is set and the node is more than
                            ' BinaryResources.GetInt(21) nodes below iTop, the bracket is rebuilt
                            ' around xPrevious. Each side extends by a multiple of the elevation
                            ' difference, and the near limit keeps a lower bound.
                            If v1stTimeCal And i > iTop + BinaryResources.GetInt(21) Then
                                offsetNear = Math.Max(xPrevious - BinaryResources.GetDouble(237) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)), BinaryResources.GetDouble(237) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)))
                                offsetFar = xPrevious + BinaryResources.GetDouble(16) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i))
                            End If
                            ' A span equal to the base value becomes a multiple of the wall
                            ' length. If near and far also coincide with the solver's x, offsetFar
                            ' is moved away from the right surface so the bracket has width.
                            If dSpan = BinaryResources.GetDouble(8) Then
                                dSpan = BinaryResources.GetDouble(237) * pbeam.L
                                If offsetFar = offsetNear Then
                                    If offsetFar = pSolver.RES.x Then
                                        offsetFar = pStage.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(241)
                                    End If
                                    If offsetNear = pSolver.RES.x Then
                                        offsetFar = pStage.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(69) * pbeam.L
                                    End If
                                End If
                            End If

                            nNoImprove = BinaryResources.GetInt(1)
                            xCenter = (pStage.RightSurface(BinaryResources.GetInt(1)).X + offsetFar + pStage.RightSurface(BinaryResources.GetInt(1)).X + offsetNear) / BinaryResources.GetDouble(11)
                            ' The search starts at the right surface X plus the elevation
                            ' difference times the same tangent form, this time with phi from
                            ' ActiveSpringsB of the node.
                            xCenter = pStage.RightSurface(BinaryResources.GetInt(1)).X + (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * Math.Tan(BinaryResources.GetDouble(231) - pSolver.ActiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                            ' The first bracket is the offset range divided by
                            ' BinaryResources.GetDouble(85), placed symmetrically around xCenter.
                            ' Example: offsets 2 and 10 give a width of 8 divided by that value.
                            dSpan = Math.Abs(offsetFar - offsetNear) / BinaryResources.GetDouble(85)
                            xLeft = xCenter - dSpan / BinaryResources.GetDouble(11)
                            xRight = xCenter + dSpan / BinaryResources.GetDouble(11)

                            ' Both bracket ends are evaluated before the loop. The quadratic step
                            ' needs three points, and the centre is evaluated inside the loop.
                            fLeft = CDbl(RightWedgeActiveCFS(i, pStage, StageIndex, pSolver, xLeft, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                            fRight = CDbl(RightWedgeActiveCFS(i, pStage, StageIndex, pSolver, xRight, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                            ' Pmax starts from the better bracket end. Every later update is a
                            ' Math.Max, so the stored force never falls during the search of a
                            ' node.
                            Pmax(i) = Math.Max(fLeft, fRight)

                            ' xMin and xMax are absolute x limits measured from the right surface.
                            ' A step that lands outside them ends the search.
                            xMin = pStage.RightSurface(BinaryResources.GetInt(1)).X + offsetNear
                            xMax = pStage.RightSurface(BinaryResources.GetInt(1)).X + offsetFar
                            ' Tolerance for the relative change between successive centre values,
                            ' used to stop once improvements become small.
                            tolerance = BinaryResources.GetDouble(426)
                            fPrevious = BinaryResources.GetDouble(8)
                            fFirst = BinaryResources.GetDouble(8)
                            ' From here a quadratic search runs, capped by
                            ' BinaryResources.GetInt(45). Each pass evaluates the centre, checks
                            ' the stopping rules, fits a quadratic through the three points and
                            ' moves the bracket one way, evaluating only the new end point.
                            nNoImprove = BinaryResources.GetInt(1)

                            'Quadratic search for the critical wedge
                            For iter = BinaryResources.GetInt(1) To BinaryResources.GetInt(45) - 1 Step BinaryResources.GetInt(0)
                                iNode = i
                                ' The centre evaluation can raise Pmax even when the stopping
                                ' rules below end the loop right after.
                                fCenter = CDbl(RightWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xCenter, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                                Pmax(i) = Math.Max(Pmax(i), fCenter)
                                ' Only a centre value above fPrevious counts as progress. Equal or
                                ' lower values go to the no-improvement count.
                                If fCenter > fPrevious Then
                                    ' Passes before index BinaryResources.GetInt(0) only record
                                    ' fFirst. Later passes test the relative tolerance and reset
                                    ' the no-improvement count.
                                    If iter >= BinaryResources.GetInt(0) Then
                                        ' The relative change divides by fCenter. Example: 101
                                        ' after 100 gives about 0.0099, so the search stops if
                                        ' tolerance is above that.
                                        If Math.Abs((fCenter - fPrevious) / fCenter) < tolerance Then
                                            Pmax(i) = Math.Max(fCenter, Pmax(i))
                                            Exit For
                                        End If
                                        nNoImprove = BinaryResources.GetInt(1)
                                    Else
                                        fFirst = fCenter
                                    End If
                                    fPrevious = fCenter
                                Else
                                    ' A run of non-improving centres ends the search only if the
                                    ' first recorded value beats both the current and the previous
                                    ' centre. Pmax then keeps fFirst.
                                    nNoImprove = nNoImprove + BinaryResources.GetInt(0)
                                    If nNoImprove >= BinaryResources.GetInt(21) AndAlso (fFirst > fCenter And fFirst > fPrevious) Then
                                        Pmax(i) = Math.Max(fFirst, Pmax(i))
                                        Exit For
                                    End If
                                End If

                                ' The derivative from the three-point quadratic, halved by
                                ' BinaryResources.GetDouble(11), gives the step from xCenter to
                                ' xNew. Its size also sets the width of the next bracket.
                                derivative = GeometryHelpers.CalculateQuadraticDerivative(xLeft, fLeft, xCenter, fCenter, xRight, fRight)
                                xNew = xCenter + derivative / BinaryResources.GetDouble(11)
                                dSpan = Math.Abs(xNew - xCenter)
                                ' Leaving the [xMin, xMax] window ends the search. Pmax then takes
                                ' fPrevious if that is larger.
                                If xNew < xMin Or xNew > xMax Then
                                    Pmax(i) = Math.Max(fPrevious, Pmax(i))
                                    Exit For
                                End If
                                fPrevious = fCenter
                                iNode = i
                                ' When the step goes right, the old centre becomes the left point
                                ' and a new right point is placed beyond xNew, capped at xMax.
                                ' Example: xCenter 10 and xNew 12 give xLeft 10 and xRight =
                                ' Min(xMax, 12 + 2 / BinaryResources.GetDouble(11)).
                                If xNew > xCenter Then
                                    xLeft = xCenter
                                    fLeft = fCenter
                                    xRight = Math.Min(xMax, xNew + dSpan / BinaryResources.GetDouble(11))
                                    fRight = CDbl(RightWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xRight, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                                ElseIf xNew < xCenter Then
                                    ' This is the mirror case: the old centre becomes the right
                                    ' point, and the new left point is floored at xMin.
                                    xRight = xCenter
                                    fRight = fCenter
                                    xLeft = Math.Max(xMin, xNew - dSpan / BinaryResources.GetDouble(11))
                                    fLeft = CDbl(RightWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xLeft, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                                Else
                                    ' A zero step (xNew equal to xCenter) ends the search, since
                                    ' the bracket could not move.
                                    Pmax(i) = Math.Max(fPrevious, Pmax(i))
                                    Exit For
                                End If
                                ' The next pass evaluates the function at this new centre, so each
                                ' pass costs two wedge evaluations.
                                xCenter = xNew
                            Next

                            ' The node is finished unless ExtendSearch is on and the rounded
                            ' xPrevious matches the absolute rounded far offset. Only then does
                            ' the range widen and the Do repeat for the same node.
                            If Not pStage.WedgeSettingsData.ExtendSearch OrElse Math.Round(xPrevious, BinaryResources.GetInt(17)) <> Math.Abs(Math.Round(offsetFar, BinaryResources.GetInt(17))) Then
                                Exit Do
                            End If

                            'Critical wedge lies on the search limit: widen the range
                            ratioMin += BinaryResources.GetDouble(1)
                            ' Both ratios grow by fixed steps. Once ratioMax reaches
                            ' BinaryResources.GetDouble(60), the widening stops.
                            ratioMax += BinaryResources.GetDouble(17)
                            If ratioMax >= BinaryResources.GetDouble(60) Then
                                ' Continue For targets the node loop, not the Do. It moves to the
                                ' next node and skips the textbox clearing below.
                                Continue For
                            End If

                            ' The message pieces go into fixed slots. String.Concat joins them in
                            ' slot order, not in the order they are assigned here.
                            parts = New String(BinaryResources.GetInt(20) - 1) {}
                            parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57471)
                            parts(BinaryResources.GetInt(0)) = CStr(StageIndex)
                            parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58422)
                            parts(BinaryResources.GetInt(2)) = CStr(pSolver.RES.EL(i))
                            parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58139)
                            parts(BinaryResources.GetInt(16)) = CStr(Math.Round(xPrevious, BinaryResources.GetInt(15)))
                            parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58577)
                            parts(BinaryResources.GetInt(18)) = CStr(reportValue)
                            parts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 62450)
                            ' UnitConversions.ProjectName is shared module state. It is
                            ' overwritten here and again just below, so it ends up holding the
                            ' last message built, not a project name.
                            UnitConversions.ProjectName = String.Concat(parts)
                            If pLog IsNot Nothing Then
                                msg = TextDecoder.Decode("", 57951) & UnitConversions.ProjectName
                                pLog.WriteMSG(msg)
                            End If
                            ' Records the widened ratio range, rounded, for the log before the Do
                            ' builds the next bracket.
                            UnitConversions.ProjectName = TextDecoder.Decode("", 58599) & CStr(Math.Round(ratioMin, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62822) & CStr(Math.Round(ratioMax, BinaryResources.GetInt(2)))
                            If pLog IsNot Nothing Then
                                msg = TextDecoder.Decode("", 57951) & UnitConversions.ProjectName
                                pLog.WriteMSG(msg)
                            End If
                        Loop
                        ' Clears any progress text after each right-side node finishes normally.
                        If textbox_i IsNot Nothing Then
                            textbox_i.Text = ""
                        End If
                    Next
                End If
            End If

            'Left side wedges
            If Side = -1 Then
                ' For the left side, iTop is found from the elevation of the last point of the
                ' left surface, not the first.
                iTop = WallDesign.Find_iAtEL(pSolver, pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                iTop = Math.Max(iTop, BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To iTop Step BinaryResources.GetInt(0)
                    Pmax(i) = BinaryResources.GetDouble(8)
                Next
                If iTop < pSolver.NodeCount() Then
                    For i = iTop + BinaryResources.GetInt(0) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        ' Same per-node ratio reset as on the right. Here, though, each node is
                        ' searched once, with no ExtendSearch widening loop.
                        If Not v1stTimeCal Then
                            ratioMin = ratioMinStart
                            ratioMax = ratioMaxStart
                        End If
                        ' Each node starts from the base force and base report value, so nothing
                        ' from the previous node's search is carried except xPrevious.
                        Pmax(i) = BinaryResources.GetDouble(8)
                        reportValue = BinaryResources.GetDouble(8)
                        dSpan = Math.Min(BinaryResources.GetDouble(1), BinaryResources.GetDouble(456) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)))
                        ' The left offsets use phi from ActiveSpringsB and are measured leftward
                        ' from the solver's x. xMin is RES.x − offsetFar and xMax is RES.x −
                        ' offsetNear.
                        offsetNear = (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * ratioMin * Math.Tan(BinaryResources.GetDouble(231) - pSolver.ActiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                        offsetFar = (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * ratioMax * Math.Tan(BinaryResources.GetDouble(231) - pSolver.ActiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                        If i > BinaryResources.GetInt(16) Then
                            If v1stTimeCal Then
                                offsetFar = Math.Max(offsetFar, xPrevious * BinaryResources.GetDouble(52))
                            End If
                        End If
                        nNoImprove = BinaryResources.GetInt(1)
                        ' Same recentring around xPrevious as on the right, but the lower bound of
                        ' the near limit uses BinaryResources.GetDouble(457).
                        If v1stTimeCal And i > iTop + BinaryResources.GetInt(21) Then
                            offsetNear = Math.Max(xPrevious - BinaryResources.GetDouble(237) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)), BinaryResources.GetDouble(457) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)))
                            offsetFar = xPrevious + BinaryResources.GetDouble(16) * (pSolver.RES.EL(iTop) - pSolver.RES.EL(i))
                        End If
                        If dSpan = BinaryResources.GetDouble(8) Then
                            dSpan = BinaryResources.GetDouble(237) * pSolver.RES.L
                        End If
                        ' Only a bracket that has collapsed onto the solver's x is reopened, by
                        ' moving offsetFar. Any other equal pair is left as it is.
                        If offsetFar = offsetNear And offsetFar = pSolver.RES.x Then
                            If offsetFar = pSolver.RES.x Then
                                offsetFar = pSolver.RES.x - BinaryResources.GetDouble(241)
                            End If
                            If offsetNear = pSolver.RES.x Then
                                offsetFar = pSolver.RES.x - BinaryResources.GetDouble(69) * pSolver.RES.L
                            End If
                        End If
                        ' xPrevious first takes the bracket midpoint and is replaced by xBest
                        ' after the search. Example: RES.x 20 with offsets 2 and 6 gives 20 − 8 /
                        ' BinaryResources.GetDouble(11).
                        xPrevious = pSolver.RES.x - (offsetFar + offsetNear) / BinaryResources.GetDouble(11)

                        xCenter = (pSolver.RES.x - offsetFar + pSolver.RES.x - offsetNear) / BinaryResources.GetDouble(11)
                        dSpan = Math.Abs(offsetFar - offsetNear) / BinaryResources.GetDouble(85)
                        ' The starting centre on this side is RES.x minus the elevation difference
                        ' times the tangent form.
                        xCenter = pSolver.RES.x - (pSolver.RES.EL(iTop) - pSolver.RES.EL(i)) * Math.Tan(BinaryResources.GetDouble(231) - pSolver.ActiveSpringsB(i).Phi(StageIndex) / BinaryResources.GetDouble(11))
                        xLeft = xCenter - dSpan / BinaryResources.GetDouble(11)
                        xRight = xCenter + dSpan / BinaryResources.GetDouble(11)

                        fLeft = CDbl(LeftWedgeActiveCFS(i, pStage, StageIndex, pSolver, xLeft, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                        fRight = CDbl(LeftWedgeActiveCFS(i, pStage, StageIndex, pSolver, xRight, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))

                        ' The window is mirrored: the far offset gives the leftmost x and the near
                        ' offset the rightmost.
                        xMin = pSolver.RES.x - offsetFar
                        xMax = pSolver.RES.x - offsetNear
                        tolerance = BinaryResources.GetDouble(426)
                        fPrevious = BinaryResources.GetDouble(8)
                        fFirst = BinaryResources.GetDouble(8)
                        ' xBest follows the centre of the last improving evaluation. It becomes
                        ' xPrevious for the next node.
                        xBest = xCenter
                        nNoImprove = BinaryResources.GetInt(1)
                        ' On this side Pmax is seeded from the bracket ends after the window is
                        ' set. The rest of the search keeps only Math.Max updates.
                        Pmax(i) = Math.Max(fLeft, fRight)

                        'Quadratic search for the critical wedge
                        For iter = BinaryResources.GetInt(1) To BinaryResources.GetInt(45) - 1 Step BinaryResources.GetInt(0)
                            iNode = i
                            fCenter = CDbl(LeftWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xCenter, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                            Pmax(i) = Math.Max(fCenter, Pmax(i))
                            If fCenter > fPrevious Then
                                If iter >= BinaryResources.GetInt(0) Then
                                    ' Convergence here also records xBest, so the next node's
                                    ' bracket is placed around the converged centre.
                                    If Math.Abs((fCenter - fPrevious) / fCenter) < tolerance Then
                                        Pmax(i) = Math.Max(fCenter, Pmax(i))
                                        xBest = xCenter
                                        Exit For
                                    End If
                                    Pmax(i) = Math.Max(Pmax(i), fCenter)
                                    nNoImprove = BinaryResources.GetInt(1)
                                Else
                                    fFirst = fCenter
                                End If
                                fPrevious = fCenter
                                ' Any improving centre updates both fPrevious and xBest.
                                xBest = xCenter
                            Else
                                nNoImprove = nNoImprove + BinaryResources.GetInt(0)
                                ' When the no-improvement count is reached, the search always
                                ' ends. The first path keeps fFirst; the other sets Pmax to the
                                ' larger of fFirst and fCenter, replacing values found earlier.
                                If nNoImprove >= BinaryResources.GetInt(21) Then
                                    ' The If(...) = BinaryResources.GetInt(1) form compares a 1/0
                                    ' result with a table value, so this test depends on that
                                    ' value as well as on fFirst and fPrevious.
                                    If fFirst > fCenter And If(Not (fFirst >= fPrevious), 1, 0) = BinaryResources.GetInt(1) Then
                                        Pmax(i) = Math.Max(fFirst, Pmax(i))
                                        xBest = xCenter
                                        Exit For
                                    End If
                                    Pmax(i) = Math.Max(fFirst, fCenter)
                                    Exit For
                                End If
                            End If

                            derivative = GeometryHelpers.CalculateQuadraticDerivative(xLeft, fLeft, xCenter, fCenter, xRight, fRight)
                            xNew = xCenter + derivative / BinaryResources.GetDouble(11)
                            dSpan = Math.Abs(xNew - xCenter)
                            If xNew < xMin Or xNew > xMax Then
                                Pmax(i) = Math.Max(fPrevious, Pmax(i))
                                Exit For
                            End If
                            fPrevious = fCenter
                            If xNew > xCenter Then
                                xLeft = xCenter
                                fLeft = fCenter
                                xRight = Math.Min(xMax, xNew + dSpan / BinaryResources.GetDouble(11))
                                fRight = CDbl(LeftWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xRight, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                            ElseIf xNew < xCenter Then
                                xRight = xCenter
                                fRight = fCenter
                                xLeft = Math.Max(xMin, xNew - dSpan / BinaryResources.GetDouble(11))
                                fLeft = CDbl(LeftWedgeActiveCFS(iNode, pStage, StageIndex, pSolver, xLeft, analyzer, pSection, CodeSet, Side, pBoring, SoilLayers, iMatTendon, textbox_i, iMatMesh, bSmoothActiveProfileDistributions, groundX, groundY, BinaryResources.GetInt(1) <> 0, limitMin, limitMax, bWedgeFlag, pLog, BinaryResources.GetInt(1) <> 0, pProject, bNewLine, bDCeph00))
                            Else
                                Pmax(i) = Math.Max(fPrevious, Pmax(i))
                                Exit For
                            End If
                            xCenter = xNew
                        Next
                        ' Hands the best centre to the next node's bracket.
                        xPrevious = xBest
                        ' Ka receives per-node wedge forces only from this left-side loop.
                        Ka(i) = Pmax(i)
                    Next
                End If
            End If

            ' On repeat calculations of larger models (node count above
            ' BinaryResources.GetInt(54)) in early stages, a configured message is shown in
            ' textbox_i and logged.
            If Not v1stTimeCal AndAlso (pSolver.NodeCount() > BinaryResources.GetInt(54) And If(StageIndex < BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1)) Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 60946)
                UnitConversions.Update_TXTbox(textbox_i, UnitConversions.ProjectName)
                If pLog IsNot Nothing Then
                    msg = TextDecoder.Decode("", 57951) & UnitConversions.ProjectName
                    pLog.WriteMSG(msg)
                End If
            End If

            'Remove local drops in the wedge force profile
            For i = BinaryResources.GetInt(0) To pSolver.NodeCount() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Replaces a force lower than the one at the previous loop index by the mean of
                ' the previous and next values. Because this runs in order, a replaced value is
                ' compared at the next node. Example: 50, 40, 60 turns the 40 into (50 + 60) /
                ' BinaryResources.GetDouble(11).
                If Pmax(i) < Pmax(i - BinaryResources.GetInt(0)) Then
                    Pmax(i) = (Pmax(i - BinaryResources.GetInt(0)) + Pmax(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                End If
            Next

            ' Drive_Ka runs after Pmax is final and before the Rankine-form arrays below are
            ' filled.
            Drive_Ka(StageIndex, pSolver, Side)
            ' All per-node work arrays use the same bound as Pmax, so each node index means the
            ' same position in every one of them.
            sumForce = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            paTop = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            paBottom = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            paTopAdj = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            paBottomAdj = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            tmpStage = New StageListHelpers.StageSettings()
            kaTop = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            kaBottom = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}
            sigmaV = New Double(pSolver.NodeCount() + BinaryResources.GetInt(0) - 1) {}

            'Rankine active pressures and their integrated force
            If Side <= BinaryResources.GetInt(1) Then
                ' On this branch the surface elevation is the Y of the last left-surface point.
                ' Soil above WallTopActive adds a lump force from ActiveP_LevelGround.
                surfaceY = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                If pStage.WallTopActive < surfaceY Then
                    extraForceLeft = ActiveP_LevelGround(StageIndex, pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, surfaceY, pStage.WallTopActive, BinaryResources.GetDouble(1), pSection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), pbeam, wlRight, pBoring, SoilLayers, CodeSet, bSmoothActiveProfileDistributions, pStage, pProject)
                End If
                ' The temporary left surface becomes level at the last point's elevation, spanning
                ' from the first X to the last X. The right surface is level at its first point's
                ' elevation.
                tmpStage.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                tmpStage.LeftSurface(BinaryResources.GetInt(1)).X = pStage.LeftSurface(BinaryResources.GetInt(1)).X
                tmpStage.LeftSurface(BinaryResources.GetInt(1)).Y = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                tmpStage.LeftSurface(BinaryResources.GetInt(0)).X = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                tmpStage.LeftSurface(BinaryResources.GetInt(0)).Y = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                tmpStage.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                tmpStage.RightSurface(BinaryResources.GetInt(1)).X = pStage.RightSurface(BinaryResources.GetInt(1)).X
                tmpStage.RightSurface(BinaryResources.GetInt(1)).Y = pStage.RightSurface(BinaryResources.GetInt(1)).Y
                tmpStage.RightSurface(BinaryResources.GetInt(0)).X = pStage.RightSurface(pStage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                tmpStage.RightSurface(BinaryResources.GetInt(0)).Y = pStage.RightSurface(BinaryResources.GetInt(1)).Y

                ' With this water mode, pressures use the solver's WaterPressureO in a single
                ' pass, and the adjusted arrays start as copies.
                If If(pStage.WaterData.Mode > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Or pStage.WaterData.Mode = BinaryResources.GetInt(2) Then
                    For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        ' Earth pressure coefficient of the form (k − sin φ)/(k + sin φ), with k =
                        ' BinaryResources.GetDouble(9). It is taken separately from the A and B
                        ' springs, since their soils can differ at a layer boundary.
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex)))
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pSolver.RES.x, pSolver.RES.EL(i), wlLeft, pSolver.WaterPressureO(i, StageIndex), tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        ' Pressure = σv·Ka minus BinaryResources.GetDouble(11)·c·√Ka, never below
                        ' BinaryResources.GetDouble(8). Cohesion can therefore clip shallow
                        ' pressures to that base value.
                        paTop(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex)))
                        paBottom(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                        paTopAdj(i) = paTop(i)
                        paBottomAdj(i) = paBottom(i)
                    Next
                Else
                    ' Otherwise two passes run. The first uses hydrostatic pore pressure from
                    ' wlLeft, with unit weight Water(...).Height times UnitsFactor, for
                    ' paTop/paBottom. The second uses WaterPressureO for the adjusted arrays.
                    gammaW = pSection.Water(BinaryResources.GetInt(1)).Height * pSection.ProjectInfo.UnitsFactor
                    For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex)))
                        ' Pore pressure is the head above the node times gammaW, clamped so that
                        ' nodes above the water level get the base value.
                        porePressure = Math.Max(wlLeft - pSolver.RES.EL(i), BinaryResources.GetDouble(8)) * gammaW
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pSolver.RES.x, pSolver.RES.EL(i), wlLeft, porePressure, tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        paTop(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex)))
                        paBottom(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsA(i).Phi(StageIndex)))
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pSolver.RES.x, pSolver.RES.EL(i), wlLeft, pSolver.WaterPressureO(i, StageIndex), tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        paTopAdj(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.ActiveSpringsB(i).Phi(StageIndex)))
                        paBottomAdj(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                    Next
                End If

                ' Running force by the trapezoid rule: each step adds the height between the two
                ' loop indices times (paBottom at the previous index + paTop here) /
                ' BinaryResources.GetDouble(11). Example: a height of 2 with pressures 10 and 14
                ' adds 48 / BinaryResources.GetDouble(11).
                sumForce(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(0) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    dTemp = (pSolver.RES.EL(i - BinaryResources.GetInt(0)) - pSolver.RES.EL(i)) * (paBottom(i - BinaryResources.GetInt(0)) + paTop(i)) / BinaryResources.GetDouble(11)
                    sumForce(i) = sumForce(i - BinaryResources.GetInt(0)) + dTemp
                Next
                ' The lump force for soil above the wall top is added from node bc(StageIndex), or
                ' from BinaryResources.GetInt(1) if bc(StageIndex) is lower, down to the end, so
                ' every lower total includes it.
                If extraForceLeft > BinaryResources.GetDouble(8) Then
                    For i = Math.Max(pSolver.RES.bc(StageIndex), BinaryResources.GetInt(1)) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        sumForce(i) += extraForceLeft
                    Next
                End If
            Else
                surfaceY = pStage.RightSurface(BinaryResources.GetInt(1)).Y
                For i = BinaryResources.GetInt(0) To pStage.RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    surfaceY = Math.Max(surfaceY, pStage.RightSurface(i).Y)
                Next
                ' The right lump force applies only when WallTopActive is below the first
                ' right-surface point, whose X and Y go to ActiveP_LevelGround.
                If pStage.WallTopActive < pStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                    extraForceRight = ActiveP_LevelGround(StageIndex, pStage.RightSurface(BinaryResources.GetInt(1)).X, pStage.RightSurface(BinaryResources.GetInt(1)).Y, pStage.WallTopActive, BinaryResources.GetDouble(1), pSection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), pbeam, wlRight, pBoring, SoilLayers, CodeSet, bSmoothActiveProfileDistributions, pStage, pProject)
                End If
                tmpStage.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                tmpStage.LeftSurface(BinaryResources.GetInt(1)).X = pStage.LeftSurface(BinaryResources.GetInt(1)).X
                tmpStage.LeftSurface(BinaryResources.GetInt(1)).Y = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                tmpStage.LeftSurface(BinaryResources.GetInt(0)).X = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                tmpStage.LeftSurface(BinaryResources.GetInt(0)).Y = pStage.LeftSurface(pStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                tmpStage.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                tmpStage.RightSurface(BinaryResources.GetInt(1)).X = pStage.RightSurface(BinaryResources.GetInt(1)).X
                tmpStage.RightSurface(BinaryResources.GetInt(1)).Y = pStage.RightSurface(BinaryResources.GetInt(1)).Y
                tmpStage.RightSurface(BinaryResources.GetInt(0)).X = pStage.RightSurface(pStage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                tmpStage.RightSurface(BinaryResources.GetInt(0)).Y = pStage.RightSurface(BinaryResources.GetInt(1)).Y

                If If(pStage.WaterData.Mode > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Or pStage.WaterData.Mode = BinaryResources.GetInt(2) Then
                    For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex)))
                        ' On this branch, vertical stress is taken at pbeam.X plus the wall width,
                        ' with wlRight and WaterPressureP, and pressures come from
                        ' PassiveSpringsA/B.
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pbeam.X + pbeam.WallWidth(), pSolver.RES.EL(i), wlRight, pSolver.WaterPressureP(i, StageIndex), tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        paTop(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex)))
                        paBottom(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                        paTopAdj(i) = paTop(i)
                        paBottomAdj(i) = paBottom(i)
                    Next
                Else
                    gammaW = pSection.Water(BinaryResources.GetInt(1)).Height * pSection.ProjectInfo.UnitsFactor
                    For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex)))
                        porePressure = Math.Max(wlRight - pSolver.RES.EL(i), BinaryResources.GetDouble(8)) * gammaW
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pbeam.X + pbeam.WallWidth(), pSolver.RES.EL(i), wlRight, porePressure, tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        paTop(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex)))
                        paBottom(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                        kaTop(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsA(i).Phi(StageIndex)))
                        sigmaV(i) = SurfaceCalculations.SVE(pProject.Slabs, StageIndex, pbeam.X + pbeam.WallWidth(), pSolver.RES.EL(i), wlRight, pSolver.WaterPressureP(i, StageIndex), tmpStage, pBoring, pbeam, BinaryResources.GetInt(0) <> 0, iCalcCount, SoilLayers, pSection, BinaryResources.GetInt(0) <> 0, bSmoothActiveProfileDistributions, CodeSet, BinaryResources.GetInt(0) <> 0, pProject)
                        paTopAdj(i) = Math.Max(sigmaV(i) * kaTop(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i)), BinaryResources.GetDouble(8))
                        kaBottom(i) = (BinaryResources.GetDouble(9) - Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex))) / (BinaryResources.GetDouble(9) + Math.Sin(pSolver.PassiveSpringsB(i).Phi(StageIndex)))
                        paBottomAdj(i) = Math.Max(sigmaV(i) * kaBottom(i) - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                    Next
                End If

                sumForce(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(0) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    dTemp = (pSolver.RES.EL(i - BinaryResources.GetInt(0)) - pSolver.RES.EL(i)) * (paBottom(i - BinaryResources.GetInt(0)) + paTop(i)) / BinaryResources.GetDouble(11)
                    sumForce(i) = sumForce(i - BinaryResources.GetInt(0)) + dTemp
                Next
                If extraForceRight > BinaryResources.GetDouble(8) Then
                    For i = Math.Max(pSolver.RES.bc(StageIndex), BinaryResources.GetInt(1)) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                        sumForce(i) += extraForceRight
                    Next
                End If
            End If

            'Nodes where the wedge force starts from zero pressure
            jumpIndices = New List(Of Integer)()
            jumpForces = New List(Of Double)()
            ' Looks for nodes where the Rankine-form pressures above and below are both at the
            ' base value while the wedge still has force, so the wedge force must start from
            ' nothing.
            For i = BinaryResources.GetInt(0) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                If paTopAdj(i) = BinaryResources.GetDouble(8) And paBottomAdj(i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) And Pmax(i) > BinaryResources.GetDouble(8) Then
                    ' The force step to place is the rise in Pmax since the previous loop index,
                    ' never negative.
                    deltaForce = Math.Max(Pmax(i) - Pmax(i - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))
                    dz = pSolver.RES.EL(i - BinaryResources.GetInt(0)) - pSolver.RES.EL(i)
                    ' The top pressure is chosen so that, by the trapezoid rule, it and the
                    ' previous adjusted bottom carry deltaForce. Example: deltaForce 12 over
                    ' height 2 with the previous bottom at p gives
                    ' 12·BinaryResources.GetDouble(11)/2 − p.
                    paTopAdj(i) = Math.Max(deltaForce * BinaryResources.GetDouble(11) / dz - paBottomAdj(i - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))
                    If Side <= BinaryResources.GetInt(1) Then
                        ' If both springs share a soil, the bottom copies the top. Otherwise the
                        ' vertical stress is backed out of the top pressure by inverting the
                        ' pressure formula and reapplied with the bottom soil's Ka and cohesion.
                        If pSolver.ActiveSpringsA(i).SoilIndex(StageIndex) = pSolver.ActiveSpringsB(i).SoilIndex(StageIndex) Then
                            paBottomAdj(i) = paTopAdj(i)
                        Else
                            sigmaBack = (paTopAdj(i) + BinaryResources.GetDouble(11) * pSolver.ActiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i))) / kaTop(i)
                            paBottomAdj(i) = Math.Max(kaBottom(i) * sigmaBack - BinaryResources.GetDouble(11) * pSolver.ActiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                        End If
                    ElseIf pSolver.PassiveSpringsA(i).SoilIndex(StageIndex) = pSolver.PassiveSpringsB(i).SoilIndex(StageIndex) Then
                        paBottomAdj(i) = paTopAdj(i)
                    Else
                        sigmaBack = (paTopAdj(i) + BinaryResources.GetDouble(11) * pSolver.PassiveSpringsA(i).Cohesion(StageIndex) * Math.Sqrt(kaTop(i))) / kaTop(i)
                        paBottomAdj(i) = Math.Max(kaBottom(i) * sigmaBack - BinaryResources.GetDouble(11) * pSolver.PassiveSpringsB(i).Cohesion(StageIndex) * Math.Sqrt(kaBottom(i)), BinaryResources.GetDouble(8))
                    End If
                    ' The two lists are appended together, so the same position in each refers to
                    ' the same node.
                    jumpForces.Add(deltaForce)
                    jumpIndices.Add(i)
                End If
            Next
            ' When enough jumps exist, the running force at each listed jump node from position
            ' BinaryResources.GetInt(1) on is set to that node's Pmax. The scaling ratio there
            ' then equals the base ratio.
            If jumpForces.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To jumpIndices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    iJump = jumpIndices(i)
                    sumForce(iJump) = Pmax(iJump)
                Next
            End If

            'Apply the wedge forces to the springs
            limitFactor = BinaryResources.GetDouble(43)
            ' Three ways to apply forces: scale pressures by Pmax/sumForce, let
            ' ActiveWedgePressureDeltaForceAdjust adjust them, or build pressures from force
            ' increments node by node.
            If Not pStage.WedgeSettingsData.DistributeByIncrements Then
                If pStage.WedgeSettingsData.ScaleToWedgeForce Then
                    If Side = -1 Then
                        For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                            If sumForce(i) > BinaryResources.GetDouble(8) Then
                                ' Each node's pressures are multiplied by the ratio of wedge force
                                ' to Rankine-form force at that depth. Example: Pmax 30 against
                                ' sumForce 20 raises both pressures by 1.5.
                                dTemp = Pmax(i) / sumForce(i)
                                pSolver.ActiveSpringsA(i).ActivePressure(StageIndex) = paTopAdj(i) * dTemp
                                pSolver.ActiveSpringsB(i).ActivePressure(StageIndex) = paBottomAdj(i) * dTemp
                            Else
                                ' On the left, nodes without positive running force get the base
                                ' pressure. On the right such nodes keep whatever pressure they
                                ' had.
                                pSolver.ActiveSpringsA(i).ActivePressure(StageIndex) = BinaryResources.GetDouble(8)
                                pSolver.ActiveSpringsB(i).ActivePressure(StageIndex) = BinaryResources.GetDouble(8)
                            End If
                        Next
                    Else
                        For i = BinaryResources.GetInt(1) To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                            If sumForce(i) > BinaryResources.GetDouble(8) Then
                                dTemp = Pmax(i) / sumForce(i)
                                pSolver.PassiveSpringsA(i).ActivePressure(StageIndex) = paTopAdj(i) * dTemp
                                pSolver.PassiveSpringsB(i).ActivePressure(StageIndex) = paBottomAdj(i) * dTemp
                            End If
                        Next
                    End If
                Else
                    ' In this mode the adjusted pressures, coefficients, vertical stresses and
                    ' Pmax are handed to ActiveWedgePressureDeltaForceAdjust.
                    ActiveWedgePressureDeltaForceAdjust(StageIndex, pSolver, Side, paTopAdj, paBottomAdj, kaTop, kaBottom, sigmaV, Pmax)
                End If
            ElseIf Side = -1 Then
                ' iSurface is the node at the left ground surface. iFirstPositive is the first
                ' node whose Pmax is positive, and incremental loading starts just after it.
                surfaceEL = pStage.GetSurfaceELleft()
                iSurface = WallDesign.Find_iAtEL(pSolver.RES.EL, surfaceEL)
                iFirstPositive = GeometryHelpers.ArrayFind1stPositiveIndex(Pmax)
                iStartNode = BinaryResources.GetInt(0)
                ' A first positive force more than BinaryResources.GetInt(2) nodes below the
                ' surface can be spread over a longer height, starting at a node between the
                ' surface and the first force.
                If iFirstPositive > iSurface + BinaryResources.GetInt(2) Then
                    ' The start node is BinaryResources.GetDouble(17) times the sum of the two
                    ' indices, converted with CInt.
                    iDistStart = CInt(BinaryResources.GetDouble(17) * (iFirstPositive + iSurface))
                    pressure = BinaryResources.GetDouble(11) * Pmax(iFirstPositive) / (pSolver.RES.EL(iFirstPositive - BinaryResources.GetInt(0)) - pSolver.RES.EL(iFirstPositive))
                    ' Spreading happens only if putting the first force on one segment would need
                    ' a pressure above the at-rest value times limitFactor.
                    If pressure > pSolver.AtRestV(iFirstPositive, StageIndex) * limitFactor Then
                        ' Pressure recomputed over the height from iDistStart down to
                        ' EL(iFirstPositive − BinaryResources.GetInt(0)), so it is lower when the
                        ' height is larger.
                        pressure = Pmax(iFirstPositive) / (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(iFirstPositive - BinaryResources.GetInt(0)))
                        For i = iDistStart To iFirstPositive Step BinaryResources.GetInt(0)
                            ' The pressure grows linearly with depth: the factor (EL(iDistStart) −
                            ' EL(i))/(EL(iDistStart) − EL(iFirstPositive)) vanishes at iDistStart
                            ' and reaches 1 at iFirstPositive.
                            pSolver.ActiveSpringsA(i).ActivePressure(StageIndex) = pressure * (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(i)) / (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(iFirstPositive))
                            AdjustJsoilSpringActivePressureFromI(pSolver.ActiveSpringsA(i), StageIndex, pSolver.ActiveSpringsB(i), kaTop(i), kaBottom(i))
                        Next
                    End If
                    ' Incremental loading starts after the first positive node only when the
                    ' spread branch was taken. Otherwise it starts at BinaryResources.GetInt(0).
                    iStartNode = iFirstPositive + BinaryResources.GetInt(0)
                End If
                For i = iStartNode To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    ' Top pressure chosen so that, by the trapezoid rule, it and the B pressure at
                    ' the previous loop index carry the rise in Pmax over that height. Each node
                    ' therefore depends on the pressure just written above it.
                    pressure = BinaryResources.GetDouble(11) * (Pmax(i) - Pmax(i - BinaryResources.GetInt(0))) / (pSolver.RES.EL(i - BinaryResources.GetInt(0)) - pSolver.RES.EL(i)) - pSolver.ActiveSpringsB(i - BinaryResources.GetInt(0)).ActivePressure(StageIndex)
                    ' Only positive results are written. A node whose force does not rise enough
                    ' keeps its earlier pressure, and its B spring is left to
                    ' AdjustJsoilSpringActivePressureFromI only when A changes.
                    If pressure > BinaryResources.GetDouble(8) Then
                        pSolver.ActiveSpringsA(i).ActivePressure(StageIndex) = pressure
                        AdjustJsoilSpringActivePressureFromI(pSolver.ActiveSpringsA(i), StageIndex, pSolver.ActiveSpringsB(i), kaTop(i), kaBottom(i))
                    End If
                Next
                ' Smoothing runs over consecutive node ranges from the surface down. A range
                ' closes when the A spring's soil index matches that of the B spring at the range
                ' start, or at the last node.
                iLastSmooth = iSurface
                iLastNode = pSolver.NodeCount()
                For i = iSurface To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    If If(pSolver.ActiveSpringsA(i).SoilIndex(StageIndex) = pSolver.ActiveSpringsB(iLastSmooth).SoilIndex(StageIndex), 1, 0) = BinaryResources.GetInt(1) Or i = iLastNode Then
                        pSolver.Smooth_SPLI_l(StageIndex, iLastSmooth, i, BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(85))
                        iLastSmooth = i
                    End If
                Next
            Else
                ' The right side follows the same steps with PassiveSprings, GetSurfaceELright and
                ' Smooth_SPRI_R. The spread always starts at the surface node, and the limit
                ' compares against ResultsRa.
                surfaceEL = pStage.GetSurfaceELright()
                iSurface = WallDesign.Find_iAtEL(pSolver.RES.EL, surfaceEL)
                iFirstPositive = GeometryHelpers.ArrayFind1stPositiveIndex(Pmax)
                iStartNode = BinaryResources.GetInt(0)
                If iFirstPositive > iSurface + BinaryResources.GetInt(2) Then
                    iDistStart = iSurface
                    pressure = BinaryResources.GetDouble(11) * Pmax(iFirstPositive) / (pSolver.RES.EL(iFirstPositive - BinaryResources.GetInt(0)) - pSolver.RES.EL(iFirstPositive))
                    If pressure > pSolver.ResultsRa(iFirstPositive, StageIndex) * limitFactor Then
                        pressure = Pmax(iFirstPositive) / (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(iFirstPositive - BinaryResources.GetInt(0)))
                        For i = iDistStart To iFirstPositive Step BinaryResources.GetInt(0)
                            pSolver.PassiveSpringsA(i).ActivePressure(StageIndex) = pressure * (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(i)) / (pSolver.RES.EL(iDistStart) - pSolver.RES.EL(iFirstPositive))
                            AdjustJsoilSpringActivePressureFromI(pSolver.PassiveSpringsA(i), StageIndex, pSolver.PassiveSpringsB(i), kaTop(i), kaBottom(i))
                        Next
                    End If
                    iStartNode = iFirstPositive + BinaryResources.GetInt(0)
                End If
                For i = iStartNode To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    pressure = BinaryResources.GetDouble(11) * (Pmax(i) - Pmax(i - BinaryResources.GetInt(0))) / (pSolver.RES.EL(i - BinaryResources.GetInt(0)) - pSolver.RES.EL(i)) - pSolver.PassiveSpringsB(i - BinaryResources.GetInt(0)).ActivePressure(StageIndex)
                    If pressure > BinaryResources.GetDouble(8) Then
                        pSolver.PassiveSpringsA(i).ActivePressure(StageIndex) = pressure
                        AdjustJsoilSpringActivePressureFromI(pSolver.PassiveSpringsA(i), StageIndex, pSolver.PassiveSpringsB(i), kaTop(i), kaBottom(i))
                    End If
                Next
                iLastSmooth = iSurface
                iLastNode = pSolver.NodeCount()
                For i = iSurface To pSolver.NodeCount() Step BinaryResources.GetInt(0)
                    If If(pSolver.PassiveSpringsA(i).SoilIndex(StageIndex) = pSolver.PassiveSpringsB(iLastSmooth).SoilIndex(StageIndex), 1, 0) = BinaryResources.GetInt(1) Or i = iLastNode Then
                        pSolver.Smooth_SPRI_R(StageIndex, iLastSmooth, i, BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(85))
                        iLastSmooth = i
                    End If
                Next
            End If

            ' The loop ends after one pass unless v1stTimeCal is set and the deepest wedge force
            ' falls below BinaryResources.GetDouble(2) times the deepest running Rankine-form
            ' force.
            If Not v1stTimeCal OrElse Not (Pmax(Pmax.GetUpperBound(BinaryResources.GetInt(1))) < BinaryResources.GetDouble(2) * sumForce(sumForce.GetUpperBound(BinaryResources.GetInt(1)))) Then
                Exit Do
            End If

            'Wedge force is too low compared with the Rankine force: warn and repeat
            iText = BinaryResources.GetInt(905)
            ' The warning joins configured texts 905 and 906 with a decoded separator. Text 907 is
            ' the dialog title.
            warning = ReportModule.SelectConfigTextByIndex(iText) & TextDecoder.Decode("", 62450)
            iText = BinaryResources.GetInt(906)
            warning = warning & ReportModule.SelectConfigTextByIndex(iText)
            ' The dialog is shown only when MseCalculator.IsEnabled is False. The log entry is
            ' written in both cases.
            If Not MseCalculator.IsEnabled Then
                iText = BinaryResources.GetInt(907)
                MsgBox(warning, CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(iText))
            End If
            If pLog IsNot Nothing Then
                msg = TextDecoder.Decode("", 57951) & warning
                pLog.WriteMSG(msg)
            End If
            ' v1stTimeCal is reassigned from BinaryResources.GetInt(1) before the next pass. The
            ' caller sees this value because the parameter is ByRef.
            v1stTimeCal = BinaryResources.GetInt(1) <> 0
        Loop
    End Sub

    ''' <summary>
    ''' The surcharge of the Newton-Raphson active wedge (CFS) solution, as case 2 of
    ''' CalculateSurchargesFromWedgeSolution takes it from the plain wedge: the solution is run on two
    ''' copies of pSolver, without and with the additional loads (the flag that
    ''' Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson's callers pass as ConsiderAddPos), and
    ''' the difference of the two is written into pSolver's surcharges (SplitSurcharges as
    ''' SetSurchargesFromSaDifferenceWithSmoothing takes it). CSt is the calculation step of the caller.
    ''' </summary>
    Public Sub Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson_AndSurcharge(ByVal StageIndex As Integer, ByVal Side As Integer, ByRef pSolver As WallAnalysis.WallSolver, ByRef pOptions As FlowBoundaryHelpers.AnalysisOptions, ByRef pStage As StageListHelpers.StageSettings, ByRef pReferenceStage As StageListHelpers.StageSettings, ByRef pBoring As BoringHelpers.Boring, ByVal phyOrDrive As Boolean, ByRef Ka() As Double, ByRef iCalcCount As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef pSection As SummaryTableBuilder.DesignSection, ByRef v1stTimeCal As Boolean, ByRef textbox_i As TextBox, ByRef bSmoothActiveProfileDistributions As Boolean, ByRef pbeam As WallAnalysis.RetainingWall, ByRef pLog As FileUtilities.LogFile, ByRef pProject As CountryLookup.ProjectModel, ByRef iMatMesh As Integer, ByVal SplitSurcharges As Boolean, ByRef CSt As Integer)
        ' Two separate solver copies are used so that each run writes its pressures into its own
        ' springs, leaving pSolver untouched until the final call.
        Dim tmpSection As New WallAnalysis.WallSolver
        Dim tmpSection_with_Surch As New WallAnalysis.WallSolver
        ' CInt(False) is 0 and CInt(True) is -1 in Visual Basic. These Integers fill the
        ' iMatTendon position of the called method, which passes it on to every wedge evaluation.
        Dim withoutLoads As Integer = CInt(False)
        Dim withLoads As Integer = CInt(True)
        ' Each copy is taken from pSolver just before its own run, so both runs start from the
        ' same solver state.
        pSolver.CopyTo(tmpSection, False, False, False, False)
        ' v1stTimeCal, Ka and iCalcCount are ByRef and shared by both runs. Whatever the first run
        ' writes to them is the input of the second run, and Ka ends with the second run's values.
        Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson(StageIndex, Side, tmpSection, pOptions, pStage, pReferenceStage, pBoring, phyOrDrive, Ka, iCalcCount, SoilLayers, CodeSet, pSection, v1stTimeCal, textbox_i, bSmoothActiveProfileDistributions, pbeam, pLog, pProject, iMatMesh, withoutLoads, False)
        pSolver.CopyTo(tmpSection_with_Surch, False, False, False, False)
        Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson(StageIndex, Side, tmpSection_with_Surch, pOptions, pStage, pReferenceStage, pBoring, phyOrDrive, Ka, iCalcCount, SoilLayers, CodeSet, pSection, v1stTimeCal, textbox_i, bSmoothActiveProfileDistributions, pbeam, pLog, pProject, iMatMesh, withLoads, False)
        ' The results without and with loads, together with Side, StageIndex, SplitSurcharges and
        ' the unit system, go to SetSurchargesFromSaDifferenceWithSmoothing, which writes into
        ' pSolver.
        SetSurchargesFromSaDifferenceWithSmoothing(tmpSection, tmpSection_with_Surch, Side, StageIndex, pSolver, SplitSurcharges, pSection.ProjectInfo.UnitSystem)
    End Sub
End Module
