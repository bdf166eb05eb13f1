Partial Module SlopeStability
    ' Extensions of the files that an outside wall analysis leaves beside its project (PAR_DeleteAnalysisFiles removes them).
    ' No file of the program writes or names them otherwise, so each is read from its name.
    Private Const PAR_In2 As String = ".In2"
    Private Const PAR_Run As String = ".Run"
    Private Const PAR_Output As String = ".Output"
    Private Const PAR_Out_LTF As String = ".Out.LTF"
    Private Const PAR_Par_LTX As String = ".Par.LTX"
    Private Const PAR_Run_prt As String = ".Run.prt"
    Private Const PAR_Par_TXT As String = ".Par.TXT"
    Private Const PAR_prt As String = ".prt"

    Public PrimaryLabel As String = ""
    Public SecondaryLabel As String = ""
    ''' <summary>
    ''' Unlike the labels around it, FourthLabel, FifthLabel and SixthLabel have no initializer, so
    ''' they start as Nothing rather than an empty string; string members such as Length fail on
    ''' them until they are assigned.
    ''' </summary>
    Public FourthLabel As String
    Public FifthLabel As String
    Public SixthLabel As String
    Public TertiaryLabel As String = ""
    Public AlternateFolder As String = ""
    Public EnableSpringCheck As Boolean = True
    Public ApplyDrivingSideRule As Boolean = False
    Public ApplyWaterRule As Boolean = False
    Public ApplyStageRule As Boolean = False
    Public SelectedStageIndex As Integer = -1
    Public StageCountLimit As Integer = 0
    Public SkipImpactCheck As Boolean
    Public ReportSpringForces As Boolean = False

    ''' <summary>Calculate Impact Stresses For PARATIE
    ''' </summary>
    ''' <param name="a">Project Data class</param>
    ''' <param name="StageRef">Line References which we want to calculate Impact Stresses
    ''' </param>
    ''' <param name="iExc">iExc line Reference Array</param>
    ''' <param name="iExcStart">iExcStart line Reference Array</param>
    ''' <param name="iExcEnd">iExcEnd line Reference Array</param>
    ''' <param name="StageFlag">Stage state:1=Calculated,2=Must be repeated(e.g.TA2)
    ''' </param>
    ''' <param name="NegExc">iLine for NegExc Array</param>
    ''' <param name="ImpactFactor">Impact Factor Array</param>
    ''' <param name="xImpactFactor">x Location for impact Factor</param>
    ''' <param name="BottomImpactFactor">Bottom Depth where we start counting crane uniform load</param>
    ''' <param name="ErrorMessage">Error Report</param>
    ''' <param name="SubTitleH">Report SubTitle</param>
    ''' <remarks></remarks>
    Public Sub CalculateImpactStressesForPARATIE(ByRef a As SummaryTableBuilder.DesignSection, ByRef StageRef As Integer(), ByRef iExc As Double(), ByRef iExcStart As Double(), ByRef iExcEnd As Double(), ByRef StageFlag As Boolean(), ByRef NegExc As Integer(), ByRef ImpactFactor As Double(), ByRef xImpactFactor As Double(), ByRef BottomImpactFactor As Double(), ByRef ErrorMessage As String, ByRef SubTitleH As String)
        ' Runs once per stage, from index 0 through the stage count. For each stage it applies
        ' impact stresses from wall 0 onto wall 1, from wall 1 onto wall 0, or not at all,
        ' depending on the flag and depth left by SteppedWalls_ImpactFactor. Walls(0) and Walls(1)
        ' are both read for every stage, so the section needs at least two walls.
        Dim i As Integer
        Dim nStages As Integer = a.GetNumberOfStages
        ' ReDim sets an upper bound of nStages, so every array here holds nStages + 1 entries,
        ' from index 0 through nStages, matching the inclusive loop below. The caller's arrays are
        ' replaced, not preserved, so anything they held before the call is lost.
        ReDim StageRef(nStages)
        ReDim NegExc(nStages)

        '1.8.1.5
        ReDim iExc(nStages)
        ReDim iExcStart(nStages)
        ReDim iExcEnd(nStages)
        ReDim StageFlag(nStages)

        ReDim ImpactFactor(nStages)
        ReDim xImpactFactor(nStages)
        ReDim BottomImpactFactor(nStages)

        Dim ApplyImpactFactors As Boolean
        Dim SubTitleImpact As String

        ' One formatter is shared by the SteppedWalls_ImpactFactor calls of every stage.
        Dim FF As New FormulaFormatting.FractionBuilder
        Dim nStages2 = a.GetNumberOfStages
        For i = 0 To nStages2
            ' -1 marks a stage that neither branch below handles, and both arrays keep that value
            ' for such stages.
            StageRef(i) = -1
            NegExc(i) = -1

            ' This 8 is overwritten by the call below. Both branches act only when the returned
            ' depth exceeds the same 8, so a stage that returns 8 or less gets no impact stresses.
            BottomImpactFactor(i) = 8


            ' κάθε impact stress/pressure θεωρεί η κατατομή με αυτήν τη σειρά:
            ApplyImpactFactors = True
            SubTitleImpact = ""


            ' The depth returned here is stored for the stage, and ApplyImpactFactors, tested
            ' after this call, picks which of the two branches below runs.
            BottomImpactFactor(i) = SoilSpringSetup.MseCalculator.SteppedWalls_ImpactFactor(
                               i,
                              a.Walls(0).MyWall, a.Walls(1).MyWall,
                              a.Walls(0).Stages(i), a.Walls(1).Stages(i),
                              ApplyImpactFactors, SubTitleImpact,
                              SubTitleH & " We ignore part of Impact Stresses below the point of excavation+6.00m",
                              False, FF, a.ProjectInfo)


            ' The two tests are exclusive, since nothing between them changes ApplyImpactFactors,
            ' so at most one branch runs per stage. For example, True with a depth of 9 runs this
            ' branch, False with 9 runs the next one, and either flag with 8 runs neither.
            If ApplyImpactFactors And BottomImpactFactor(i) > 8 Then

                ' ErrorMessage is appended to and never cleared, so text from the caller and from
                ' earlier stages stays ahead of this stage's tagged message and the subtitle the
                ' call produced.
                ErrorMessage &= "<ErrorExcav><Excav>" & vbLf &
             SubTitleH & "Highest excavation Depth and Crane Uniform Load are ignored for the stage " & i & "<end>"
                ErrorMessage &= SubTitleImpact

                ' StageRef names the wall whose settings go first into SetImpactStresses_MyWToW2
                ' (0 here, 1 in the mirrored branch), and NegExc names the other wall. The other
                ' wall's stage is then marked as having no calculated spring.
                StageRef(i) = 0
                NegExc(i) = 1
                a.Walls(1).Stages(i).SpringIsCalculated = False

                'Ορισμός iExc 
                a.Walls(0).Settings.RES.bb(i) = WallDesign.Find_iExc(a.Walls(0).Settings, a.Walls(0).Stages(i))


                ' περνάει να εξεταστεί μαζί με τα αποχωμετπικας για PARATIE
                SoilSpringSetup.MseCalculator.SetImpactStresses_MyWToW2(i,
                                a.Walls(0).Settings, a.Walls(1).Settings,
                                a.Walls(0).Stages(i), -1,
                                BottomImpactFactor(i),
                                iExc(i), iExcStart(i), iExcEnd(i),
                                ImpactFactor(i), xImpactFactor(i),
                                a.Walls(0).MyWall, a.Walls(1).Stages(i))

                ' Set only after the stage's stresses are passed on; it stays False from the ReDim
                ' for stages that neither branch handles.
                StageFlag(i) = True
            End If

            ' Mirror of the branch above with the walls swapped: wall 1's settings and stage go
            ' first, and wall 0's stage loses its calculated spring. Unlike that branch, it
            ' appends nothing to ErrorMessage.
            If ApplyImpactFactors = False And BottomImpactFactor(i) > 8 Then
                a.Walls(0).Stages(i).SpringIsCalculated = False
                StageRef(i) = 1
                NegExc(i) = 0
                'Ορισμός iExc 
                a.Walls(1).Settings.RES.bb(i) = WallDesign.Find_iExc(a.Walls(1).Settings, a.Walls(1).Stages(i))

                ' The arguments are those of the previous branch with every wall index swapped,
                ' and the stage's entries of the iExc, impact factor and x arrays sit in the same
                ' positions.
                SoilSpringSetup.MseCalculator.SetImpactStresses_MyWToW2(i,
                                a.Walls(1).Settings, a.Walls(0).Settings,
                                a.Walls(1).Stages(i), -1, BottomImpactFactor(i), iExc(i), iExcStart(i), iExcEnd(i), ImpactFactor(i), xImpactFactor(i), a.Walls(1).MyWall, a.Walls(0).Stages(i))

                StageFlag(i) = True
            End If

        Next
    End Sub

    ''' <summary>
    ''' Paths are built by plain concatenation, so myFolder must already end with a directory
    ''' separator. Each deletion sits in its own Try with an empty Catch, so a missing or locked
    ''' file is skipped without notice and the remaining deletions still run.
    ''' </summary>
    Public Sub PAR_DeleteAnalysisFiles(ByVal myFolder As String, ByRef PARATIE_PrjName As String, Optional ByVal IncludePRJfile As Boolean = True)

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_In2)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Run)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Output)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Out_LTF)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Par_LTX)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Run_prt)
        Catch ex As Exception

        End Try

        Try
            My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_Par_TXT)
        Catch ex As Exception

        End Try


        ' Only the bare .prt file depends on IncludePRJfile; .Run.prt above is a separate name and
        ' is deleted either way. With the default of True, all eight extensions are tried.
        If IncludePRJfile = True Then
            Try
                My.Computer.FileSystem.DeleteFile(myFolder & PARATIE_PrjName & PAR_prt)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>Return PARATIE Driving side sign for a specific line to implement different attitude for
    ''' Both-sides PARATIE analyses(Negative E.G.) in a sample FOUNDATION analysis</summary>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PARATIE_DrivingSide(ByRef x As Integer, ByRef a As SummaryTableBuilder.DesignSection, ByVal y As Integer) As Integer
        'x=FOR WHICH STEP
        'y=S
        PARATIE_DrivingSide = y
        ' Without UserDrivingSide the function returns y unchanged. With it, only an x of 0 or 1
        ' combined with a ProblemType from 0 to 3 replaces y; any other x or type still returns y.
        ' Types 0 and 1 flip sign between x = 0 and x = 1, type 2 always gives 1 and type 3 always
        ' gives -1; for example, ProblemType 0 gives -1 at x = 0 and 1 at x = 1.
        If a.UserDrivingSide Then
            Select Case x
                Case 0
                    Select Case a.ProblemType
                        Case 0 ' excavation left 
                            PARATIE_DrivingSide = -1
                        Case 1 'excavation right 
                            PARATIE_DrivingSide = 1
                        Case 2 'excavation left right both sides
                            PARATIE_DrivingSide = 1
                        Case 3 'Lateral articulation
                            PARATIE_DrivingSide = -1
                    End Select

                Case 1
                    'Calculate y for Positive excavation x=1
                    Select Case a.ProblemType
                        Case 0 ' excavation left 
                            PARATIE_DrivingSide = 1
                        Case 1 'excavation right 
                            PARATIE_DrivingSide = -1
                        Case 2 'excavation left right both sides
                            PARATIE_DrivingSide = 1
                        Case 3 'Lateral articulation
                            PARATIE_DrivingSide = -1
                    End Select


            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns one "Z nd" record for wall WW: its x position (or TopAdUp when a.ShapeType is 2),
    ''' then the wall's bottom and top elevations and the Zero value, ending with the EW-001 tag.
    ''' </summary>
    Public Function PAR_ADD_WALLgeneral(ByRef WW As WallAnalysis.RetainingWall, ByRef x As Integer, ByVal STRP As String, ByRef a As SummaryTableBuilder.DesignSection, ByRef iStart As Integer, ByRef TopAdUp As Double) As String
        'V12.1.1.0
        Dim Out2 As String = ""
        Dim Top As Double, Bot As Double
        Dim iordinate As Integer

        Dim Top2 As Double

        Dim ConsiderTopToPreviewSheetPile As Boolean = False

        Dim Bot2 As Double
        Dim Zero As Integer = 1
        ' Zero is 1 when iStart is 0 and otherwise the negated iStart; for example, iStart = 3
        ' writes -3 and iStart = -2 writes 2.
        If iStart <> 0 Then Zero = -iStart

        'Top and Bottom Depth
        Top = WW.Top                    'START OF WORLD WALL
        ' The bottom is measured down from the top by the wall length, so a top of 2 with L = 10
        ' gives -8.
        Bot = WW.Top - WW.L             'END OF WORLD WALL

        Dim DistanceTypeUnit As Integer

        Try


            ' With no anchors, Anchors(0) throws and the Catch takes over, leaving Top2 at the
            ' wall's top.
            iordinate = a.Anchors.Count - 1
            Top2 = a.Anchors(0).WallElementsTopEL(WW, a.Anchors, x)
            Top2 = Math.Max(Top, Top2)
            Bot2 = a.Anchors(0).WallElementsBotEL(WW, a.Anchors, x)

            ConsiderTopToPreviewSheetPile = False
        Catch ex As Exception
            Top2 = Top
            ConsiderTopToPreviewSheetPile = False
        End Try


        ' The flag is False on both paths above, so the Top and Bot written below are WW's own
        ' values, and the anchor-based Top2 and Bot2 do not reach the output.
        If ConsiderTopToPreviewSheetPile Then
            Top = Math.Max(Top, Top2)
            Bot = Math.Min(Bot, Bot2)
        End If

        ' The first value is rounded to 2 decimal places by default and to 1 when UnitSystem is 1.
        ' For example, WW.X = 1.2345 is written as 1.23, or as 1.2 under UnitSystem 1; Bot and Top
        ' are written unrounded.
        DistanceTypeUnit = 2

        If a.ProjectInfo.UnitSystem = 1 Then DistanceTypeUnit = 1
        If Not a.ShapeType = 2 Then
            Out2 &=
                "Z nd" & STRP & "" & Math.Round(WW.X, DistanceTypeUnit) & "" & Bot & "" & Top & "" & Zero & "    EW-001"
        Else
            ' ShapeType 2 replaces the wall's X with TopAdUp and always uses 3 places, whatever
            ' the unit system, so TopAdUp = 0.12345 is written as 0.123.
            DistanceTypeUnit = 3

            Out2 &=
                "Z nd" & STRP & "" & Math.Round(TopAdUp, DistanceTypeUnit) & "" & Bot & "" & Top & "" & Zero & "    EW-001"

        End If
        Return Out2

    End Function


    ''' <summary>
    ''' Works out the same wall top and bottom as PAR_ADD_WALLgeneral, but for a.Walls(x), with x as
    ''' the wall index; it builds no record.
    ''' </summary>
    Public Sub PAR_RET_WALLgeneral(ByRef x As Integer, ByRef a As SummaryTableBuilder.DesignSection,
                         ByRef Top As Double, ByRef Bot As Double)

        Dim WallTop As Double, WallBot As Double
        Dim Top2 As Double
        Dim iordinate As Integer
        Dim ConsiderTopToPreviewSheetPile As Boolean = False

        Dim Bot2 As Double

        'Top and Bottom Depth
        WallTop = a.Walls(x).MyWall.Top
        WallBot = a.Walls(x).MyWall.Top - a.Walls(x).MyWall.L

        Try

            iordinate = a.Anchors.Count - 1
            Top2 = a.Anchors(0).WallElementsTopEL(a.Walls(x).MyWall, a.Anchors, x)
            Top2 = Math.Max(WallTop, Top2)
            Bot2 = a.Anchors(0).WallElementsBotEL(a.Walls(x).MyWall, a.Anchors, x)

            ConsiderTopToPreviewSheetPile = False
        Catch ex As Exception
            Top2 = WallTop
            ConsiderTopToPreviewSheetPile = False
        End Try


        If ConsiderTopToPreviewSheetPile Then
            WallTop = Math.Max(WallTop, Top2)
            WallBot = Math.Min(WallBot, Bot2)

        End If


    End Sub


    ''' <summary>SubGrade Layer into a continuous ground layer in a SteppedWall Excavation face for the Paratie input file 
    ''' </summary>
    ''' <param name="r2"></param>
    ''' <param name="Bottom">The bottom depth of subgrade layer under the continuous ground layer
    ''' </param>
    ''' <param name="Top">The bottom depth of continuous ground layer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAR_ADD_SOILgeneral(ByRef r2 As List(Of StageListHelpers.StageSettings), ByRef Top As Double, ByRef Bottom As Double, ByVal STRP As String, ByRef InputNumberNegExc As Integer, ByVal STRH2 As String, ByVal STRP_Subgrade As String, ByRef iWall As Integer, ByRef Y As SummaryTableBuilder.DesignSection, ByRef IsPostExc As Boolean) As String

        ' Builds two "S" records for the same Top and Bottom, first for STRH2 and then for
        ' STRP_Subgrade, carrying opposite excavation sides. The side is taken, in this order of
        ' priority, from PARATIE_DrivingSide when Y.UserDrivingSide is set, from the sign of iWall
        ' when IsPostExc is set, or otherwise from the ground levels of the stages in r2. On
        ' return, iWall holds -1 for a negative side and 1 otherwise.
        Dim IsNegativeExc As Boolean
        Dim Out2 As String = ""
        Dim i As Integer, iordinate As Integer, iordinate2 As Integer
        Dim zz As Double, zz2 As Double
        Dim EXCSideS1 As Integer = 0

        iordinate = r2.Count - 1
        Dim ExcavationSide As Integer
        Dim SideIsSet As Boolean = False

        ' On this path iWall is first replaced by the driving-side result and then set to -1 or 1
        ' further down; a result of 0 counts as positive.
        If Y.UserDrivingSide Then
            EXCSideS1 = PARATIE_DrivingSide(InputNumberNegExc, Y, iWall)
            iWall = EXCSideS1

            If EXCSideS1 < 0 Then
                IsNegativeExc = True
            Else
                IsNegativeExc = False
            End If

        ElseIf IsPostExc Then
            ' Only the sign of the incoming iWall matters here, and 0 is taken as positive.
            EXCSideS1 = iWall

            If EXCSideS1 < 0 Then
                IsNegativeExc = True
            Else
                IsNegativeExc = False
            End If

        Else
            'Check if we are looking for layer with bZ above water table or dry and what about previous layer 
            For i = 0 To r2.Count - 1
                ' zz is the last point of the left surface and zz2 the first point of the right
                ' surface. A higher left level makes the side negative, and a higher right level
                ' makes it positive.
                iordinate2 = r2(i).LeftSurface.GetUpperBound(0)
                zz = r2(i).LeftSurface(iordinate2).Y
                zz2 = r2(i).RightSurface(0).Y

                ' When the levels are equal on any stage but the last, Y.Water for that stage
                ' settles the side: Z above PrimaryValue gives negative and Z below it gives
                ' positive. The stage is passed over when the higher of the two values is at or
                ' below WallBottomActive, and Z equal to PrimaryValue also moves the scan on to
                ' the next stage.
                If zz = zz2 And i < iordinate Then
                    If Y.Water(InputNumberNegExc, i).Z > Y.Water(InputNumberNegExc, i).PrimaryValue Then
                        If Y.Water(InputNumberNegExc, i).Z <= r2(i).WallBottomActive Then Continue For
                        IsNegativeExc = True
                        SideIsSet = True
                        Exit For
                    End If
                    If Y.Water(InputNumberNegExc, i).Z < Y.Water(InputNumberNegExc, i).PrimaryValue Then
                        If Y.Water(InputNumberNegExc, i).PrimaryValue <= r2(i).WallBottomActive Then Continue For
                        IsNegativeExc = False
                        SideIsSet = True
                        Exit For
                    End If
                End If

                ' Reaching the last stage with equal levels ends the scan. With a single stage,
                ' the side counts as set and stays positive, because IsNegativeExc starts False;
                ' for example, one stage whose levels are both 5 gives ExcavationSide 2 on the
                ' first record.
                If zz = zz2 And i = iordinate Then
                    iordinate = r2.Count - 1
                    If iordinate <= 0 Then SideIsSet = True
                    Exit For
                End If

                If zz > zz2 Then
                    IsNegativeExc = True
                    SideIsSet = True
                    Exit For
                End If

                If zz < zz2 Then
                    IsNegativeExc = False
                    SideIsSet = True
                    Exit For
                End If
            Next

            ' With several stages and nothing decided, the last stage is compared again, and equal
            ' levels here give negative. So a two-stage r2 with equal levels and no water decision
            ' ends negative, while a one-stage r2 ends positive.
            If Not SideIsSet Then
                iordinate2 = r2(iordinate).LeftSurface.GetUpperBound(0)
                zz = r2(iordinate).LeftSurface(iordinate2).Y
                zz2 = r2(iordinate).RightSurface(0).Y

                If zz = zz2 Then
                    IsNegativeExc = True
                ElseIf zz > zz2 Then
                    IsNegativeExc = True
                ElseIf zz < zz2 Then
                    IsNegativeExc = False
                End If
            End If
        End If

        ' r2(0) is read on every path, so r2 needs at least one stage even when the side comes
        ' from UserDrivingSide or IsPostExc.
        iordinate = r2(0).LeftSurface.GetUpperBound(0)
        zz = r2(0).LeftSurface(iordinate).Y

        ' The first record gets side 1 for negative and 2 otherwise; the subgrade record below
        ' gets the other value.
        If IsNegativeExc Then
            ExcavationSide = 1
            iWall = -1
        Else
            ExcavationSide = 2
            iWall = 1
        End If

        Out2 = "S " & STRH2 & "" & STRP & "" & Top & "" & Bottom & "" & ExcavationSide & "    ST- 02"

        If IsNegativeExc Then
            ExcavationSide = 2
        Else
            ExcavationSide = 1
        End If

        Out2 = Out2 &
            "S " & STRP_Subgrade & "" & STRP & "" & Top & "" & Bottom & "" & ExcavationSide & "    ST- 02"

        Return Out2

    End Function

    ''' <summary>
    ''' Uses the same side rules and builds the same records as the overload above, with two
    ''' differences in the r2 scan. The water test reads each stage's own WaterData without the
    ''' WallBottomActive check, and when the last stage's levels are equal the fallback loops over
    ''' r3 instead of choosing negative directly.
    ''' </summary>
    Public Function PAR_ADD_SOILgeneral(ByRef r2 As List(Of StageListHelpers.StageSettings), ByRef Top As Double, ByRef Bottom As Double, ByVal STRP As String, ByRef InputNumberNegExc As Integer, ByVal STRH2 As String, ByVal STRP_Subgrade As String, ByRef r3 As List(Of StageListHelpers.StageSettings), ByRef Z As FlowBoundaryHelpers.FlowSettings, ByRef iWall As Integer, ByRef Y As SummaryTableBuilder.DesignSection, ByRef IsPostExc As Boolean) As String
        'V12.1.1.0

        Dim IsNegativeExc As Boolean = False, r3Negative As Boolean = False
        Dim Out2 As String = ""
        Dim i As Integer, iordinate As Integer, iordinate2 As Integer
        Dim zz As Double, zz2 As Double, zz3 As Double
        Dim EXCSideS1 As Integer = 0
        Dim ExcavationSide As Integer
        Dim SideIsSet As Boolean = False

        If Y.UserDrivingSide Then
            EXCSideS1 = PARATIE_DrivingSide(InputNumberNegExc, Y, iWall)
            iWall = EXCSideS1

            If EXCSideS1 < 0 Then
                IsNegativeExc = True
            Else
                IsNegativeExc = False
            End If

        ElseIf IsPostExc Then
            EXCSideS1 = iWall

            If EXCSideS1 < 0 Then
                IsNegativeExc = True
            Else
                IsNegativeExc = False
            End If

        Else
            'Check if we are looking for layer with bZ above water table or dry and what about previous layer 
            iordinate = r2.Count - 1
            For i = 0 To r2.Count - 1
                iordinate2 = r2(i).LeftSurface.GetUpperBound(0)
                zz = r2(i).LeftSurface(iordinate2).Y
                zz2 = r2(i).RightSurface(0).Y

                ' When Z equals PrimaryValue nothing is set, and with equal levels the later tests
                ' also fail, so the scan moves on to the next stage.
                If zz = zz2 And i < iordinate Then
                    If r2(i).WaterData.Z > r2(i).WaterData.PrimaryValue Then
                        IsNegativeExc = True
                        SideIsSet = True
                        Exit For
                    End If
                    If r2(i).WaterData.Z < r2(i).WaterData.PrimaryValue Then
                        IsNegativeExc = False
                        SideIsSet = True
                        Exit For
                    End If
                End If

                If zz = zz2 And i = iordinate Then
                    iordinate = r2.Count - 1
                    ' As in the first overload, a single stage with equal levels stops here and
                    ' keeps the False side it was declared with.
                    If iordinate <= 0 Then SideIsSet = True
                    Exit For
                End If

                If zz > zz2 Then
                    IsNegativeExc = True
                    SideIsSet = True
                    Exit For
                End If

                If zz < zz2 Then
                    IsNegativeExc = False
                    SideIsSet = True
                    Exit For
                End If
            Next

            If Not SideIsSet Then
                iordinate2 = r2(iordinate).LeftSurface.GetUpperBound(0)
                zz = r2(iordinate).LeftSurface(iordinate2).Y
                zz2 = r2(iordinate).RightSurface(0).Y

                If zz = zz2 Then
                    For i = 0 To r3.Count - 1
                        iordinate2 = r3(i).LeftSurface.GetUpperBound(0)
                        Dim zzR3 As Double = r3(i).LeftSurface(iordinate2).Y
                        zz3 = r3(i).RightSurface(0).Y

                        If zzR3 = zz3 And i = iordinate Then
                            iordinate = r2.Count - 1
                            If iordinate <= 0 Then Exit For
                            Exit For
                        End If

                        If zz > zz2 Then
                            r3Negative = True
                            Exit For
                        End If

                        If zz < zz2 Then
                            r3Negative = False
                            Exit For
                        End If
                    Next

                    If r3Negative Then
                        IsNegativeExc = True
                    Else
                        IsNegativeExc = False
                    End If
                ElseIf zz > zz2 Then
                    IsNegativeExc = True
                ElseIf zz < zz2 Then
                    IsNegativeExc = False
                End If
            End If
        End If

        ' r2(0) is indexed on every path here too, so an empty r2 fails whichever way the side was
        ' chosen.
        iordinate = r2(0).LeftSurface.GetUpperBound(0)
        zz = r2(0).LeftSurface(iordinate).Y

        If IsNegativeExc Then
            ExcavationSide = 1
        Else
            ExcavationSide = 2
        End If

        'ZZ-DB TopEL-----ZZ2-DB BottomEL
        Out2 = "S " & STRH2 & "" & STRP & "" & Top & "" & Bottom & "" & ExcavationSide & "    ST- 02"

        ' The subgrade record takes the opposite side, and iWall is set here to -1 with side 2, or
        ' to 1 with side 1.
        If IsNegativeExc Then
            ExcavationSide = 2
            iWall = -1
        Else
            ExcavationSide = 1
            iWall = 1
        End If

        Out2 = Out2 &
            "S " & STRP_Subgrade & "" & STRP & "" & Top & "" & Bottom & "" & ExcavationSide & "    ST- 02"

        Return Out2


    End Function

End Module
