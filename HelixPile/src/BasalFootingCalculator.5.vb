Imports System.Math

Partial Friend Module BasalFootingCalculator
#Region "Clough Method"

    ''' <summary>
    ''' Runs the modified Clough calculation stage by stage for excavation step iExc. A stage that
    ''' is not both flagged for Clough and active gets Clough_Done set to False and is skipped
    ''' entirely, including the factor step. For the other stages, a failure inside
    ''' Calculate_CloughDX is caught and ignored. CLOUGH_MOD_Factors then still runs for that stage,
    ''' because it sits outside the Try.
    ''' </summary>
    Public Sub CLOUGH_MOD_ALLstages(ByRef myWall As WallAnalysis.WallSolver, ByRef Excavations As List(Of StageListHelpers.StageSettings), ByRef Supports As List(Of SoilReinforcement.Support),
                             ByRef myBoring As BoringHelpers.Boring, ByVal iExc As Integer, ByVal iWall As Integer,
                             ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef SoilParam As SoilCodeDefaults.SoilCodeSet, ByRef X_Matrix As SummaryTableBuilder.DesignSection,
                             ByRef CalculatedExcavation As Boolean, ByRef HydrostaticLevel As String, ByRef SoilLog As String, ByRef CalculatingIntegration As Boolean,
                             ByRef IntegrationPoint As WallAnalysis.RetainingWall, ByRef myWallPLAXIS As WallDesign.Wall, ByRef enReport As FileUtilities.LogFile, ByRef enGraphing As CountryLookup.ProjectModel)

        ' Receives each stage's hydrostatic-level text from Calculate_CloughDX, which is appended
        ' to HydrostaticLevel after the call.
        Dim HL_Clough As String
        For istage As Integer = 0 To Excavations.Count - 1
            ' Both conditions must hold. A stage that fails either one has Clough_Done cleared and
            ' never reaches the factor check below.
            If Not (Excavations(istage).Clough_Calculate And Excavations(istage).IsActive) Then
                Excavations(istage).Clough_Done = False
                Continue For
            End If
            ' Any exception from the stage's calculation is swallowed so the remaining stages
            ' still run.
            Try
                If Excavations(istage).Clough_Calculate Then
                    ' The header names step iExc and stage istage. It is written to the report
                    ' only when a report object was passed in.
                    UnitConversions.ProjectName = "MODIFIED CLOUGH Formulas used in Step No.: " & iExc & " GNo.:" & istage & vbNewLine
                    If enReport IsNot Nothing Then enReport.WriteMSG(vbTab & vbTab & UnitConversions.ProjectName)
                    ' Stage results are always taken from wall 0 of X_Matrix, and water data from
                    ' the (iExc, istage) entry.
                    Calculate_CloughDX(istage, myWall, Excavations(istage), X_Matrix.Walls(0).Stages(istage), X_Matrix.Water(iExc, istage), myBoring,
                                         Supports, X_Matrix.ProjectInfo, iExc, Layers, SoilParam, X_Matrix, CalculatedExcavation,
                                         HL_Clough, SoilLog, CalculatingIntegration, Excavations(istage).MyXML, IntegrationPoint, myWallPLAXIS, enGraphing)
                    ' HydrostaticLevel is never reset here, so the caller's existing text is kept
                    ' and each stage adds one line.
                    HydrostaticLevel = HydrostaticLevel & HL_Clough & vbNewLine
                End If
            Catch ex As Exception

            End Try

            ' Checked for every stage that passed the filter above, whether or not the Try block
            ' succeeded.
            If Excavations(istage).Clough_Factors = True Then
                CLOUGH_MOD_Factors(istage, myWall, Excavations(istage), Supports, myBoring, iExc, iWall, Layers, SoilParam,
                                   X_Matrix, CalculatedExcavation, CalculatingIntegration, Excavations(istage).MyXML, IntegrationPoint, enGraphing)
            End If
        Next
    End Sub

#End Region

#Region "Settlement Calculations"

    ''' <summary>
    ''' For each stage, clears SettMethodCalculated and then builds a settlement trough only where
    ''' both the diaphragm flag and the Clough flag are set. X_Matrix.UseFE() picks the FE entry
    ''' point or the spring one. Both fill the WallPoints and WallXValues that Combine_SETTLEMENTS
    ''' later merges.
    ''' </summary>
    Public Sub CALC_SETTLEMENTS_ALLstages(ByRef myWall_SETTLEMENTS As List(Of StageListHelpers.StageSettings), ByRef Supports As List(Of SoilReinforcement.Support), ByRef myWall As WallAnalysis.WallSolver,
                                      ByRef myBoring As BoringHelpers.Boring, ByVal iExc As Integer, ByRef iWall As Integer,
                                      ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef SoilParam As SoilCodeDefaults.SoilCodeSet, ByRef X_Matrix As SummaryTableBuilder.DesignSection,
                                      ByRef CalculatedExcavation As Boolean, ByRef HydrostaticLevel As String, ByRef SoilLog As String, ByRef CalculatingIntegration As Boolean,
                                      ByRef IntegrationPoint As WallAnalysis.RetainingWall, ByRef WaterIndex As Integer, ByRef enGraphing As CountryLookup.ProjectModel)

        For istage As Integer = 0 To myWall_SETTLEMENTS.Count - 1
            ' Cleared first so a stage that is skipped, or whose calculation exits early, cannot
            ' keep a True flag from an earlier run; Combine_SETTLEMENTS exits unless both walls'
            ' flags are True.
            myWall_SETTLEMENTS(istage).SettMethodCalculated = False
            If myWall_SETTLEMENTS(istage).CalculateSettWithDiaphragmMethod And
            myWall_SETTLEMENTS(istage).Clough_Calculate Then
                ' STORER_SETTLEMENTSFEM forwards straight to STORER_SETTLEMENTS, so both branches
                ' produce the same trough from DisplacementDx.
                If X_Matrix.UseFE() Then
                    STORER_SETTLEMENTSFEM(istage, myWall, myWall_SETTLEMENTS(istage), Supports, myBoring, iExc, iWall, Layers,
                                      SoilParam, X_Matrix, CalculatedExcavation, HydrostaticLevel, SoilLog, CalculatingIntegration,
                                      myWall_SETTLEMENTS(istage).MyXML, IntegrationPoint, WaterIndex, enGraphing)
                Else
                    STORER_SETTLEMENTS(istage, myWall, myWall_SETTLEMENTS(istage), Supports, myBoring, iExc, iWall, Layers,
                                      SoilParam, X_Matrix, CalculatedExcavation, HydrostaticLevel, SoilLog, CalculatingIntegration,
                                      myWall_SETTLEMENTS(istage).MyXML, IntegrationPoint, WaterIndex, enGraphing)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Settlement behind the wall by the diaphragm method: the settlement trough holds the volume
    ''' of the wall's lateral deflection in the stage (DisplacementDx over RES.EL), spread as a
    ''' triangle from the wall to twice the excavation depth on the retained side (the higher
    ''' ground). The trough points go to WallPoints (X, ground Y) and the settlements, downward
    ''' negative, to WallXValues, as Combine_SETTLEMENTS and the 3D settlement segments read them.
    ''' </summary>
    Public Sub STORER_SETTLEMENTS(ByVal istage As Integer, ByRef myWall As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef Supports As List(Of SoilReinforcement.Support),
                                  ByRef myBoring As BoringHelpers.Boring, ByVal iExc As Integer, ByRef iWall As Integer,
                                  ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef SoilParam As SoilCodeDefaults.SoilCodeSet, ByRef X_Matrix As SummaryTableBuilder.DesignSection,
                                  ByRef CalculatedExcavation As Boolean, ByRef HydrostaticLevel As String, ByRef SoilLog As String, ByRef CalculatingIntegration As Boolean,
                                  ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef IntegrationPoint As WallAnalysis.RetainingWall, ByRef WaterIndex As Integer, ByRef enGraphing As CountryLookup.ProjectModel)
        ' Reset at entry so that every early Exit Sub below leaves the stage marked as not
        ' calculated.
        Stage.SettMethodCalculated = False
        ' Without the deflections or the node elevations there is no volume to spread.
        If myWall Is Nothing OrElse myWall.DisplacementDx Is Nothing OrElse myWall.RES.EL Is Nothing Then Exit Sub
        ' The last point of LeftSurface and the first point of RightSurface are the two ground
        ' points read as the wall's sides.
        Dim z As Integer = Stage.LeftSurface.GetUpperBound(0)
        Dim leftY As Double = Stage.LeftSurface(z).Y
        Dim rightY As Double = Stage.RightSurface(0).Y
        ' The lower of the two ground levels is the excavation level.
        Dim bottom As Double = Math.Min(leftY, rightY)
        ' Example: WallTopActive 0, leftY -8, rightY -1 gives bottom -8 and H 8.
        Dim H As Double = Stage.WallTopActive - bottom
        ' A wall top at or below the excavation level yields no trough.
        If H <= 0 Then Exit Sub
        ' Deflection volume between the wall top and its toe (trapezoids over the nodes).
        Dim n As Integer = Math.Min(myWall.RES.EL.GetUpperBound(0), myWall.DisplacementDx.GetUpperBound(0))
        ' Each column of DisplacementDx is a stage, so a stage index past the last column has no
        ' deflections.
        If istage > myWall.DisplacementDx.GetUpperBound(1) Then Exit Sub
        Dim Vw As Double = 0
        For k As Integer = 1 To n
            ' Trapezoid rule on absolute deflections, so movements toward either side add rather
            ' than cancel. Example: nodes at EL 0 and -2 with dx 0.01 and 0.03 give 0.5 × 0.04 × 2
            ' = 0.04.
            Vw += 0.5 * (Math.Abs(myWall.DisplacementDx(k - 1, istage)) + Math.Abs(myWall.DisplacementDx(k, istage))) * Math.Abs(myWall.RES.EL(k - 1) - myWall.RES.EL(k))
        Next
        ' The trough extends to twice the retained height, e.g. H 8 gives D 16.
        Dim D As Double = 2 * H
        ' A triangle with base D and peak dMax has area Vw, so dMax = 2·Vw/D. With Vw 0.04 and D
        ' 16, dMax is 0.005.
        Dim dMax As Double = 2 * Vw / D
        ' Retained side: right of the wall when the left ground is the excavation, else left.
        Dim x0 As Double, dir As Double, groundY As Double
        ' If the left ground is lower, the trough runs rightward from RightSurface(0). Equal
        ' ground levels take the left branch.
        If leftY < rightY Then
            x0 = Stage.RightSurface(0).X : dir = 1 : groundY = rightY
        Else
            x0 = Stage.LeftSurface(z).X : dir = -1 : groundY = leftY
        End If
        ' Gives 11 points (indices 0 to 10) spaced D/10 apart.
        Const nPts As Integer = 10
        ReDim Stage.WallPoints(nPts)
        ReDim Stage.WallXValues(nPts)
        For i As Integer = 0 To nPts
            ' X steps away from the wall in direction dir. Every point takes the retained ground
            ' level as its Y, so the profile is flat in Y.
            Stage.WallPoints(i).X = x0 + dir * D * i / nPts
            Stage.WallPoints(i).Y = groundY
            ' Settlement falls linearly from -dMax at the wall to 0 at distance D. Example: dMax
            ' 0.005 at i = 5 gives -0.0025.
            Stage.WallXValues(i) = -dMax * (1 - i / nPts)
        Next
        ' Points built leftward have descending X. Reversing keeps X ascending, which puts the
        ' wall at the last index and pairs each value with its point.
        If dir < 0 Then
            Array.Reverse(Stage.WallPoints)
            Array.Reverse(Stage.WallXValues)
        End If
        ' Set only after both arrays are fully written.
        Stage.SettMethodCalculated = True
        If MyXML IsNot Nothing Then
            ' The report rounds dMax to 4 places and D to 2.
            MyXML.Add_SimpleText("Settlement behind the wall (diaphragm method), stage " & istage & ": max " & Math.Round(dMax, 4) & " to " & Math.Round(D, 2) & " from the wall")
        End If
    End Sub

    ''' <summary>
    ''' The same trough from the wall deflections of the finite element analysis, which fills the
    ''' wall solver's DisplacementDx as the spring analysis does (guess: no file keeps a separate
    ''' FE surface settlement).
    ''' </summary>
    Public Sub STORER_SETTLEMENTSFEM(ByVal istage As Integer, ByRef myWall As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef Supports As List(Of SoilReinforcement.Support),
                                  ByRef myBoring As BoringHelpers.Boring, ByVal iExc As Integer, ByRef iWall As Integer,
                                  ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef SoilParam As SoilCodeDefaults.SoilCodeSet, ByRef X_Matrix As SummaryTableBuilder.DesignSection,
                                  ByRef CalculatedExcavation As Boolean, ByRef HydrostaticLevel As String, ByRef SoilLog As String, ByRef CalculatingIntegration As Boolean,
                                  ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef IntegrationPoint As WallAnalysis.RetainingWall, ByRef WaterIndex As Integer, ByRef enGraphing As CountryLookup.ProjectModel)
        ' Passes every argument unchanged, so the FE case uses the same DisplacementDx-based
        ' trough.
        STORER_SETTLEMENTS(istage, myWall, Stage, Supports, myBoring, iExc, iWall, Layers, SoilParam, X_Matrix, CalculatedExcavation, HydrostaticLevel, SoilLog, CalculatingIntegration, MyXML, IntegrationPoint, WaterIndex, enGraphing)
    End Sub

    ''' <summary>
    ''' Merges two walls' troughs for one stage onto a shared, sorted X grid clipped to wall 1's
    ''' right ground surface. It sums both settlements at each X and writes the same merged profile
    ''' into both stages. The merge runs only when both stages were calculated with the diaphragm
    ''' method, wall 1 has its lower ground on the left, and wall 2 does not.
    ''' </summary>
    Public Sub Combine_SETTLEMENTS(ByRef myWall_SETTLEMENTS1 As StageListHelpers.StageSettings, ByRef myWall_SETTLEMENTS2 As StageListHelpers.StageSettings,
                                   ByRef WallsAreParallel As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef enProjectInfo As ProjectInfoHelper.ProjectInfo2)
        ' Both troughs must exist; otherwise neither stage is changed.
        If myWall_SETTLEMENTS1.SettMethodCalculated = True And myWall_SETTLEMENTS2.SettMethodCalculated = True Then
            'continue
        Else
            Exit Sub
        End If
        If myWall_SETTLEMENTS1.CalculateSettWithDiaphragmMethod = True And
            myWall_SETTLEMENTS2.CalculateSettWithDiaphragmMethod = True Then
            'continue
        Else
            Exit Sub

        End If

        'if end point of settlement line 1 is above ground level exit sub
        Dim IntersectPoint As Integer = myWall_SETTLEMENTS1.LeftSurface.GetUpperBound(0)
        ' Compares wall 1's two ground points next to the wall.
        Dim MaxEndPoint_A As Double = myWall_SETTLEMENTS1.LeftSurface(myWall_SETTLEMENTS1.LeftSurface.GetUpperBound(0)).Y
        ' Wall 1 continues only when its left ground is lower, meaning its trough lies to its
        ' right.
        If MaxEndPoint_A >= myWall_SETTLEMENTS1.RightSurface(0).Y Then
            Exit Sub
        End If
        ' The Y of wall 1's first trough point becomes the Y of every merged point.
        Dim MinStartPoint_A As Double = myWall_SETTLEMENTS1.WallPoints(0).Y

        ' Wall 2 must be the mirror case, with left ground at or above right.
        Dim MaxEndPoint_B As Double = myWall_SETTLEMENTS2.LeftSurface(myWall_SETTLEMENTS2.LeftSurface.GetUpperBound(0)).Y
        If MaxEndPoint_B < myWall_SETTLEMENTS2.RightSurface(0).Y Then
            Exit Sub
        End If

        ' IntersectPoint is reused here as the last index of wall 1's trough.
        IntersectPoint = myWall_SETTLEMENTS1.WallPoints.GetUpperBound(0)
        Dim PointX(IntersectPoint) As Double
        Dim PointY(IntersectPoint) As Double
        Dim value1, value2, XMIN, XMAX As Double

        For i As Integer = 0 To IntersectPoint
            PointX(i) = myWall_SETTLEMENTS1.WallPoints(i).X
            PointY(i) = myWall_SETTLEMENTS1.WallPoints(i).Y
        Next

        Dim CountPoints2 As Integer = myWall_SETTLEMENTS2.WallPoints.GetUpperBound(0)

        ' VB evaluates the For bound once, so raising CountPoints2 inside the loop does not extend
        ' it. When both troughs have 11 points, as STORER_SETTLEMENTS makes them, each new X is
        ' placed one slot past the current end of PointX.
        For i As Integer = 0 To CountPoints2
            value2 = myWall_SETTLEMENTS2.WallPoints(i).X
            For j As Integer = 0 To IntersectPoint
                ' Exact Double equality, so an X that differs only by rounding is added as a
                ' separate point.
                If value2 = PointX(j) Then
                    'SAME X. Do not add point X
                    GoTo NEXT_i_SecondWall
                End If
            Next
            'if reahed this point Add point
            CountPoints2 = CountPoints2 + 1
            ReDim Preserve PointX(CountPoints2)
            PointX(CountPoints2) = value2
' Target for X values already present, which skips the append.
NEXT_i_SecondWall:
        Next

        'Order PointX Array
        CountPoints2 = PointX.GetUpperBound(0)
        Dim NextJ As Integer
        ' Exchange sort into ascending X. This is needed because the clipping below assumes
        ' out-of-range points sit at the ends.
        For i As Integer = 0 To (CountPoints2 - 1)
            NextJ = i + 1
            For j As Integer = NextJ To CountPoints2
                If PointX(i) > PointX(j) Then
                    GeometryHelpers.SwapValues(PointX(i), PointX(j))
                End If
            Next
        Next
        XMIN = PointX(0)
        XMAX = PointX(CountPoints2)

        'GET MIN AND MAX VALUES OF EACH CYCLE
        value1 = myWall_SETTLEMENTS1.RightSurface(0).X
        ' value1 and value2 become the X range of wall 1's right ground surface. Merged points
        ' outside that range are dropped.
        value2 = myWall_SETTLEMENTS1.RightSurface(myWall_SETTLEMENTS1.RightSurface.GetUpperBound(0)).X

LIMIT_XMAX:
        CountPoints2 = PointX.GetUpperBound(0)
        For i As Integer = CountPoints2 To 0 Step -1
            ' Because PointX is sorted, values above value2 sit at the tail. Each one is cut off
            ' and the scan restarts.
            If PointX(i) > value2 Then
                'Lower the Array size
                CountPoints2 = CountPoints2 - 1
                ' If two or fewer points would remain, the method exits and leaves both stages'
                ' troughs unchanged.
                If CountPoints2 <= 1 Then Exit Sub
                ReDim Preserve PointX(CountPoints2)
                GoTo LIMIT_XMAX
            End If
        Next i
LIMIT_XMIN:
        CountPoints2 = PointX.GetUpperBound(0)
        For i As Integer = 0 To CountPoints2
            ' A value below value1 is removed by shifting the later entries left and shrinking the
            ' array, and the scan restarts.
            If PointX(i) < value1 Then
                'Lower the Array size
                For j As Integer = i To CountPoints2 - 1
                    PointX(j) = PointX(j + 1)
                Next
                CountPoints2 = CountPoints2 - 1
                If CountPoints2 <= 1 Then Exit Sub
                ReDim Preserve PointX(CountPoints2)
                GoTo LIMIT_XMIN
            End If
        Next i

        CountPoints2 = PointX.GetUpperBound(0)
        ' z holds the summed settlement at each merged X and starts at zero.
        Dim z(PointX.GetUpperBound(0)) As Double
        For i As Integer = 0 To PointX.GetUpperBound(0)
            ' MaxEndPoint_A is reused here as the current merged X.
            MaxEndPoint_A = PointX(i)
            For j As Integer = 0 To myWall_SETTLEMENTS1.WallPoints.GetUpperBound(0)
                ' An exact X match takes wall 1's own value.
                If MaxEndPoint_A = myWall_SETTLEMENTS1.WallPoints(j).X Then
                    z(i) = z(i) + myWall_SETTLEMENTS1.WallXValues(j)
                    Exit For
                End If
            Next j
            ' Only interior points are interpolated. The first and last merged points get a value
            ' only from an exact match.
            If i < PointX.GetUpperBound(0) And i > 0 Then
                'linear interpolation
                For j As Integer = 0 To myWall_SETTLEMENTS1.WallPoints.GetUpperBound(0) - 1
                    ' Strict inequalities keep an exact match from also being interpolated.
                    If myWall_SETTLEMENTS1.WallPoints(j).X < MaxEndPoint_A And myWall_SETTLEMENTS1.WallPoints(j + 1).X > MaxEndPoint_A Then
                        'Perform interpolation
                        value1 = GeometryHelpers.Find_VALinBetweenX(PointX(i), myWall_SETTLEMENTS1.WallPoints(j).X, myWall_SETTLEMENTS1.WallXValues(j),
                                                    myWall_SETTLEMENTS1.WallPoints(j + 1).X, myWall_SETTLEMENTS1.WallXValues(j + 1))

                        z(i) = z(i) + value1
                    End If
                Next
            End If
        Next i

        For i As Integer = 0 To PointX.GetUpperBound(0)
            MaxEndPoint_A = PointX(i)
            For j As Integer = 0 To myWall_SETTLEMENTS2.WallPoints.GetUpperBound(0)
                If MaxEndPoint_A = myWall_SETTLEMENTS2.WallPoints(j).X Then
                    z(i) = z(i) + myWall_SETTLEMENTS2.WallXValues(j)
                    Exit For
                End If
            Next j
            If i < PointX.GetUpperBound(0) And i > 0 Then
                'linear interpolation
                For j As Integer = 0 To myWall_SETTLEMENTS2.WallPoints.GetUpperBound(0) - 1
                    ' This bracket test takes the pair where point j has the larger X and point j
                    ' + 1 the smaller, the reverse of the wall 1 test.
                    If myWall_SETTLEMENTS2.WallPoints(j).X > MaxEndPoint_A And myWall_SETTLEMENTS2.WallPoints(j + 1).X < MaxEndPoint_A Then
                        'Perform interpolation
                        value1 = GeometryHelpers.Find_VALinBetweenX(PointX(i), myWall_SETTLEMENTS2.WallPoints(j).X, myWall_SETTLEMENTS2.WallXValues(j),
                                                    myWall_SETTLEMENTS2.WallPoints(j + 1).X, myWall_SETTLEMENTS2.WallXValues(j + 1))

                        z(i) = z(i) + value1
                    End If
                Next
            End If
        Next i

        ' value1 starts from a stored constant and is raised to the largest summed value in z.
        value1 = BinaryResources.GetDouble(8)
        value2 = BinaryResources.GetDouble(8)
        For j As Integer = 0 To PointX.GetUpperBound(0)
            value1 = Math.Max(value1, z(j))
        Next
        CountPoints2 = PointX.GetUpperBound(0)
        ' ReDim Preserve keeps existing entries up to the new length in both stages' arrays.
        ReDim Preserve myWall_SETTLEMENTS1.WallPoints(CountPoints2)
        ReDim Preserve myWall_SETTLEMENTS2.WallPoints(CountPoints2)
        ReDim Preserve myWall_SETTLEMENTS1.WallXValues(CountPoints2)
        ReDim Preserve myWall_SETTLEMENTS2.WallXValues(CountPoints2)
        ReDim Preserve myWall_SETTLEMENTS1.WallYValues(CountPoints2)
        ReDim Preserve myWall_SETTLEMENTS2.WallYValues(CountPoints2)

        ' Starting values for the running maximum and minimum below.
        myWall_SETTLEMENTS2.SettSTART_CLOUGH_TB = BinaryResources.GetDouble(8)
        myWall_SETTLEMENTS1.SettSTART_CLOUGH_BT = BinaryResources.GetDouble(8)

        For i As Integer = 0 To CountPoints2

            ' Both walls receive identical X values, at wall 1's ground level.
            myWall_SETTLEMENTS1.WallPoints(i).X = PointX(i)
            myWall_SETTLEMENTS1.WallPoints(i).Y = MinStartPoint_A
            myWall_SETTLEMENTS2.WallPoints(i).X = PointX(i)
            myWall_SETTLEMENTS2.WallPoints(i).Y = MinStartPoint_A

            ' Both stages get the same summed settlement at each point.
            myWall_SETTLEMENTS1.WallXValues(i) = z(i)
            myWall_SETTLEMENTS2.WallXValues(i) = z(i)

            ' TB tracks the largest summed value and BT the smallest. With settlement negative
            ' downward, BT is the deepest point of the trough.
            myWall_SETTLEMENTS1.SettSTART_CLOUGH_TB = Math.Max(myWall_SETTLEMENTS1.SettSTART_CLOUGH_TB, z(i))
            myWall_SETTLEMENTS1.SettSTART_CLOUGH_BT = Math.Min(myWall_SETTLEMENTS1.SettSTART_CLOUGH_BT, z(i))

            ' Wall 2's extremes are copied from wall 1's running values.
            myWall_SETTLEMENTS2.SettSTART_CLOUGH_TB = Math.Max(myWall_SETTLEMENTS1.SettSTART_CLOUGH_TB, z(i))
            myWall_SETTLEMENTS2.SettSTART_CLOUGH_BT = Math.Min(myWall_SETTLEMENTS1.SettSTART_CLOUGH_BT, z(i))
        Next

        ' The maximum is reported only for parallel walls, rounded to enProjectInfo.Alignment
        ' places.
        If WallsAreParallel = True Then
            MyXML.Add_SimpleText(TextDecoder.Decode("", 63538))
            MyXML.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 62343),
                                  CStr(Math.Round(myWall_SETTLEMENTS1.SettSTART_CLOUGH_TB, enProjectInfo.Alignment)), enProjectInfo.Finish)
        End If

    End Sub

    ''' <summary>
    ''' Pairs wall i with wall i + 1 for every wall index and combines their settlements stage by
    ''' stage.
    ''' </summary>
    Public Sub Combine_Settlements_DS(ByRef X_Matrix As SummaryTableBuilder.DesignSection, ByRef WallsAreParallel As Boolean)
        ' With no walls there is nothing to pair.
        If X_Matrix.GetNumberOfWalls() = 0 Then Exit Sub

        For i As Integer = 0 To X_Matrix.GetNumberOfWalls() - 1
            Combine_SETTLEMENTS_AllStages(X_Matrix.Walls(i).Stages, X_Matrix.Walls(i + 1).Stages,
                                          WallsAreParallel, X_Matrix.ProjectInfo)
        Next
    End Sub

    ''' <summary>
    ''' Stages are paired by index, so wSett2 is read with wSett1's indices.
    ''' </summary>
    Public Sub Combine_SETTLEMENTS_AllStages(ByRef wSett1 As List(Of StageListHelpers.StageSettings), ByRef wSett2 As List(Of StageListHelpers.StageSettings),
                                   ByRef WallsParallel As Boolean, ByRef enProjectInfo As ProjectInfoHelper.ProjectInfo2)

        For i As Integer = 0 To wSett1.Count - 1
            ' Any exception for a pair, including an index beyond wSett2, is swallowed so that the
            ' other stages are still combined.
            Try
                Combine_SETTLEMENTS(wSett1(i), wSett2(i), WallsParallel, wSett1(i).MyXML, enProjectInfo)
            Catch ex As Exception

            End Try

        Next
    End Sub

    'Function to compute equivalent strut stiffness
    Public Function STORER_EquivalentStrutStiffness(ByRef iExc As Integer, ByRef Tie_BackStiffnessEquivalent As List(Of SoilReinforcement.Support),
                                                   ByRef StructurLines As List(Of StrutFunctions.StrutSection),
                                                   ByRef myWall As StageListHelpers.StageSettings, ByRef enProjectInfo As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef SteelFlange As FlowBoundaryHelpers.FlowSettings, ByRef TB_module As Integer, ByRef e2 As Double,
                                                   ByRef ForceExcCalc As Boolean, ByRef enReport As FormulaFormatting.FractionBuilder) As Double

        ' With no supports at all, a fixed stored constant is returned.
        If Tie_BackStiffnessEquivalent.Count = 0 Then
            Return BinaryResources.GetDouble(3)
        End If
        'step 1: Select the relevant Tie-back or Strut. 
        'Compute for each strut/tieback : Ax

        Dim Length As Double = enProjectInfo.Height
        ' Project dimensions act as scale factors: Height scales the area, Width scales the
        ' modulus, and Gap scales the effective length.
        Dim Detail As Double = enProjectInfo.Gap
        Dim Width As Double = enProjectInfo.Width

        Dim StrutTieBack_A As Double
        Dim StrutTieBack_E As Double
        Dim CurrentVal As Double

        Dim Leff As Double
        Dim counter As Integer = 0
        Dim Sum_KL As Double = 0
        ' Default result, returned when no support qualifies or when an exception occurs.
        Dim KEquivalent As Double = BinaryResources.GetDouble(3)
        Try
            ' Leff is the flange height scaled by the project's Gap value.
            Leff = SteelFlange.Height * Detail
            For iSTR As Integer = 0 To Tie_BackStiffnessEquivalent.Count - 1
                'Condition to be CheckTieback or Struct of the Wall Being Calculated.
                If (Tie_BackStiffnessEquivalent(iSTR).IsActive(iExc) And Tie_BackStiffnessEquivalent(iSTR).IsPile = False) AndAlso
                    (Tie_BackStiffnessEquivalent(iSTR).Type = 1 Or Tie_BackStiffnessEquivalent(iSTR).Type = 2) AndAlso
                    (Tie_BackStiffnessEquivalent(iSTR).WallIndex = TB_module Or Tie_BackStiffnessEquivalent(iSTR).WallIndexEnd = TB_module) Then

                    ' The section is picked from StructurLines by the support's Index. An Index
                    ' outside the list raises an exception, which the Catch below turns into the
                    ' default result.
                    StrutTieBack_A = StructurLines(Tie_BackStiffnessEquivalent(iSTR).Index).BeamData.A * Length
                    StrutTieBack_E = StructurLines(Tie_BackStiffnessEquivalent(iSTR).Index).BeamData.E * Width
                    ' Per-support value: A·E·|cos(scaled angle)| / (Lfree·Spacing). Abs makes
                    ' supports inclined either way count equally. Example: A·E 1000 with a cosine
                    ' factor of 1, Lfree 10 and Spacing 2 gives 50. A zero Lfree or Spacing gives
                    ' an infinite or NaN Double, not an exception.
                    CurrentVal = StrutTieBack_A * StrutTieBack_E * Abs(Cos(Tie_BackStiffnessEquivalent(iSTR).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) /
                        (Tie_BackStiffnessEquivalent(iSTR).Lfree * Tie_BackStiffnessEquivalent(iSTR).Spacing)
                    ' Report lines are written only when ForceExcCalc is set.
                    If ForceExcCalc Then
                        enReport.Add_TwoParameterFraction(TextDecoder.Decode("", 58099) & CStr(Math.Round(Tie_BackStiffnessEquivalent(iSTR).Elevation, 3)) & enProjectInfo.Panel & TextDecoder.Decode("", 63351),
                                                          TextDecoder.Decode("", 60762), TextDecoder.Decode("", 58177), TextDecoder.Decode("", 58060),
                                                          TextDecoder.Decode("", 62953), TextDecoder.Decode("", 58438),
                                                          CStr(Math.Round(CurrentVal, enProjectInfo.Style)), enProjectInfo.Material)
                    End If

                    ' Accumulates the sum and the count of the qualifying supports only.
                    Sum_KL += CurrentVal
                    counter += 1
                End If

            Next

            If counter >= 1 Then
                ' The mean per-support value is divided by Leff·e2. Example: Sum_KL 150 from 3
                ' supports with Leff 5 and e2 2 gives 150 / (3·5·2) = 5.
                KEquivalent = Sum_KL / (counter * Leff * e2)
                If ForceExcCalc Then
                    enReport.Add_SimpleEqual(TextDecoder.Decode("", 58736), TextDecoder.Decode("", 58157),
                                             CStr(Math.Round(Sum_KL, enProjectInfo.Style)), enProjectInfo.Material)
                    ' Reports the mean Sum_KL / counter before the final division.
                    enReport.Add_TwoParameterFraction(TextDecoder.Decode("", 62906), TextDecoder.Decode("", 58261), TextDecoder.Decode("", 61673),
                                                      TextDecoder.Decode("", 58157), counter, "",
                                                      CStr(Math.Round(Sum_KL / counter, enProjectInfo.Style)), enProjectInfo.Material)
                    enReport.Add_SimpleEqual(TextDecoder.Decode("", 60388), TextDecoder.Decode("", 58086),
                                             CStr(Math.Round(e2, 3)), enProjectInfo.Panel)
                    enReport.Add_FractionOneByTwo(TextDecoder.Decode("", 61191), TextDecoder.Decode("", 59948), TextDecoder.Decode("", 61673),
                                                  TextDecoder.Decode("", 58261), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59289), "",
                                                  TextDecoder.Decode("", 62995), TextDecoder.Decode("", 58086), "",
                                                  CStr(Math.Round(KEquivalent, 3)), "")
                End If
            End If

        Catch ex As Exception
            ' Any failure discards the partial sum and falls back to the default constant.
            KEquivalent = BinaryResources.GetDouble(3)
        End Try
        ' Returns either the computed value or the default when no support qualified.
        Return KEquivalent
    End Function


#End Region

End Module
