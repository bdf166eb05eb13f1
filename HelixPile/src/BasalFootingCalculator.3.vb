Partial Module BasalFootingCalculator

    ''' <summary>
    ''' Returns the Clough displacement check for one stage and fills dy_res and dy_cur. It computes
    ''' a system stiffness first, then a basal index, which a passed pushover check may replace. It
    ''' feeds both into CloughEQ and scales the result by the wall's surface height difference.
    ''' Wall.cz and Wall.dc record the two inputs, and fex collects a text trace of every step. When
    ''' Create_LoadDisp is set, fem_loaddisp collects the same steps as formatted lines.
    ''' </summary>
    Public Function CloughDX(ByVal nkType As Integer,
                             ByRef SoilProperty As WallAnalysis.WallSolver,
                             ByRef Load As BoringHelpers.Boring,
                             ByRef Wall As StageListHelpers.StageSettings,
                             ByRef SoilSPT As StageListHelpers.StageSettings,
                             ByRef Flexibility As FlowBoundaryHelpers.AnalysisOptions,
                             ByRef ListJoint As List(Of SoilReinforcement.Support),
                             ByRef InpProject As ProjectInfoHelper.ProjectInfo2,
                             ByRef dy_res As Double, ByRef dy_cur As Double,
                             ByRef k As Integer,
                             ByRef FEM_Elements As List(Of EarthPressure.SoilLayer2),
                             ByRef JumpLoad As SoilCodeDefaults.SoilCodeSet,
                             ByRef PushOver As SummaryTableBuilder.DesignSection,
                             ByRef TransMatrixExists As Boolean,
                             ByRef fex As String, ByRef frmopst As String,
                             ByRef Create_LoadDisp As Boolean, ByRef fem_loaddisp As FormulaFormatting.FractionBuilder,
                             ByRef PileProperty As WallAnalysis.RetainingWall, ByRef wc As WallDesign.Wall,
                             ByRef MyTable As CountryLookup.ProjectModel) As Boolean

        Dim pas As Double
        ' Defaults for the return flag and both ByRef outputs are set first, so every early Exit
        ' Function below leaves the caller with these values rather than stale ones.
        CloughDX = BinaryResources.GetInt(1) <> 0
        dy_res = BinaryResources.GetDouble(3)
        dy_cur = BinaryResources.GetDouble(3)
        Dim Displh As Double
        Dim cPF As Double, Fcap As Double, u As Double

        If Create_LoadDisp Then
            With fem_loaddisp
                .Add_SimpleText(TextDecoder.Decode("", 59425))
                .Add_SimpleText(TextDecoder.Decode("", 60194))
            End With
        End If

        Try
            ' Stiffness is computed and stored into Wall.cz before the basal index runs, so the
            ' Wall object passed on to Calculate_BasalFSIndex already carries it. Any exception
            ' here returns the defaults, though fex may already hold partial text.
            Fcap = Calculate_SystemStiffness(nkType, wc, ListJoint, Wall, InpProject, k,
                                             fex, frmopst, Create_LoadDisp, fem_loaddisp, PileProperty, MyTable)
            fex &= TextDecoder.Decode("", 63698)
            Wall.cz = Fcap
        Catch ex As Exception
            Exit Function
        End Try

        Try
            ' A failure here also returns the defaults, but by then Wall.cz has already been
            ' overwritten with the new stiffness.
            cPF = Calculate_BasalFSIndex(nkType, SoilProperty, Load, Wall, SoilSPT, Flexibility, InpProject, FEM_Elements, JumpLoad,
                                         PushOver, pas, TransMatrixExists, fex, frmopst, Create_LoadDisp, fem_loaddisp, k, PileProperty, MyTable)
        Catch ex As Exception
            Exit Function
        End Try

        ' The basal index is replaced by the pushover wall's spacing offset only when the design
        ' check passed and the stage's co flag is set. If reading that offset throws, a fixed
        ' resource value is used instead of keeping the computed index.
        If PushOver.IsDesignCheckPassed = True Then


            If PushOver.Walls(BinaryResources.GetInt(1)).Stages(nkType).co Then
                Try
                    Dim dyPush As Double = PushOver.Walls(BinaryResources.GetInt(1)).Stages(nkType).WallSpacing.Offset
                    fex &= frmopst & TextDecoder.Decode("", 59834) & Math.Round(dyPush, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63698)
                    cPF = dyPush
                    If Create_LoadDisp Then
                        With fem_loaddisp
                            .Add_SimpleEqual(TextDecoder.Decode("", 63472), TextDecoder.Decode("", 60031), Math.Round(cPF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59286))
                        End With
                    End If
                Catch ex As Exception
                    cPF = BinaryResources.GetDouble(82)
                End Try
            End If
        End If

        fex &= TextDecoder.Decode("", 63698)
        ' Wall.dc stores whichever factor was actually used, whether computed, taken from the
        ' pushover or the fallback, so it matches the u reported below.
        Wall.dc = cPF

        ' Displh is the absolute vertical gap between the left surface's last point and the right
        ' surface's resource-indexed point. For example, Y values 12.0 and 4.5 give 7.5 whichever
        ' side is higher.
        Dim lastIndex As Integer = Wall.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        Dim ymax As Double = Math.Max(Wall.LeftSurface(lastIndex).Y, Wall.RightSurface(BinaryResources.GetInt(1)).Y), ymin As Double = Math.Min(Wall.LeftSurface(lastIndex).Y, Wall.RightSurface(BinaryResources.GetInt(1)).Y)
        Displh = ymax - ymin
        Try
            ' The u trace line is always appended to fex. Only when u reaches the resource
            ' threshold are the outputs filled and the flag flipped; below it the defaults from
            ' the top stay in place.
            u = CloughEQ(Fcap, cPF, Create_LoadDisp, fem_loaddisp)
            fex &= frmopst & TextDecoder.Decode("", 58394) & Math.Round(u, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58090)
            If u >= BinaryResources.GetDouble(8) Then
                ' dy_res scales u by the height gap and a fixed divisor, while dy_cur keeps the
                ' unscaled u. The trace also prints dy_res multiplied by MyTable.GeneralInfo.Scale
                ' between the Panel and Finish texts.
                dy_res = (u * Displh) / BinaryResources.GetDouble(88)
                dy_cur = u
                CloughDX = BinaryResources.GetInt(0) <> 0
                fex &= frmopst & TextDecoder.Decode("", 58822) & Math.Round(dy_res, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59425) & MyTable.GeneralInfo.Panel & TextDecoder.Decode("", 62312) & Math.Round(dy_res * MyTable.GeneralInfo.Scale, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59425) & MyTable.GeneralInfo.Finish & TextDecoder.Decode("", 63698)
                If Create_LoadDisp Then
                    With fem_loaddisp
                        .Add_FractionTwoByOne(TextDecoder.Decode("", 57490) & GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 61720), GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 61654), "", TextDecoder.Decode("", 59918), TextDecoder.Decode("", 62337), "", TextDecoder.Decode("", 59099), "", "", Math.Round(dy_res * MyTable.GeneralInfo.Scale, BinaryResources.GetInt(3)), InpProject.Finish)
                        .Add_SimpleText(TextDecoder.Decode("", 61002))
                        .Add_SimpleText(TextDecoder.Decode("", 58240))
                    End With
                End If
            End If
        Catch ex As Exception
            ' Any exception from CloughEQ or the formatting resets the flag. dy_res and dy_cur may
            ' already hold new values if the failure came after they were assigned.
            fex &= frmopst & TextDecoder.Decode("", 59217)
            CloughDX = BinaryResources.GetInt(1) <> 0
            If Create_LoadDisp Then
                With fem_loaddisp
                    .Add_SimpleText(TextDecoder.Decode("", 59565))
                End With
            End If
        End Try
    End Function

    ''' <summary>
    ''' Evaluates (a·Force^p + c)·cPf^q, where all four coefficients are resource values. The factor
    ''' enters only as a power, so doubling cPf multiplies the result by 2^q whatever the force. The
    ''' inputs are not modified despite being ByRef.
    ''' </summary>
    Public Function CloughEQ(ByRef Force As Double, ByRef cPf As Double, ByRef Create_LoadDisp As Boolean, ByRef fem_loaddisp As FormulaFormatting.FractionBuilder) As Double
        Dim b As Double = BinaryResources.GetDouble(7)
        CloughEQ = (BinaryResources.GetDouble(864) * (Force ^ BinaryResources.GetDouble(392)) + BinaryResources.GetDouble(22)) * (cPf ^ BinaryResources.GetDouble(865))
        If Create_LoadDisp Then
            With fem_loaddisp
                ' Appends the equation and its result, rounded, to the narrative; the returned
                ' value itself is not rounded.
                .Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 60912), TextDecoder.Decode("", 61370), TextDecoder.Decode("", 59278), TextDecoder.Decode("", 60304), TextDecoder.Decode("", 57577), TextDecoder.Decode("", 60762), "", TextDecoder.Decode("", 63169), "", "", "", TextDecoder.Decode("", 61993), TextDecoder.Decode("", 63742), TextDecoder.Decode("", 60900), "", Math.Round(CloughEQ, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58905))
            End With
        End If
    End Function

    ''' <summary>
    ''' Uses the same formula as the reporting overload but writes no narrative; the plotting code
    ''' uses it to sample curves. Both bodies must be kept identical or the plotted curves will
    ''' disagree with the reported values.
    ''' </summary>
    Public Function CloughEQ(ByRef Force As Double, ByRef cPf As Double) As Double
        Dim b As Double = BinaryResources.GetDouble(7)
        CloughEQ = (BinaryResources.GetDouble(864) * (Force ^ BinaryResources.GetDouble(392)) + BinaryResources.GetDouble(22)) * (cPf ^ BinaryResources.GetDouble(865))
    End Function

    ''' <summary>
    ''' Runs CloughDX for one stage and stores its outcome on Wall. Wall.de gets the flag, Wall.db
    ''' the unscaled u and Wall.da the displacement converted to the project's unit system. Any
    ''' failure leaves all three at defaults.
    ''' </summary>
    Public Sub Calculate_CloughDX(ByRef nkType As Integer, ByRef SoilProperty As WallAnalysis.WallSolver,
                                  ByRef Wall As StageListHelpers.StageSettings,
                                  ByRef SoilSPT As StageListHelpers.StageSettings,
                                  ByRef Flexibility As FlowBoundaryHelpers.AnalysisOptions,
                                  ByRef Load As BoringHelpers.Boring,
                                  ByRef ListJoint As List(Of SoilReinforcement.Support),
                                  ByRef InpProject As ProjectInfoHelper.ProjectInfo2, ByRef k As Integer,
                                  ByRef FEM_Elements As List(Of EarthPressure.SoilLayer2),
                                  ByRef JumpLoad As SoilCodeDefaults.SoilCodeSet,
                                  ByRef PushOver As SummaryTableBuilder.DesignSection,
                                  ByRef TransMatrixExists As Boolean,
                                  ByRef fex As String, ByRef frmopst As String,
                                  ByRef Create_LoadDisp As Boolean, ByRef fem_loaddisp As FormulaFormatting.FractionBuilder,
                                  ByRef PileProperty As WallAnalysis.RetainingWall, ByRef wc As WallDesign.Wall,
                                  ByRef MyTable As CountryLookup.ProjectModel)

        Dim dyres As Double = 0, dycur As Double = 0, conv As Boolean = BinaryResources.GetInt(1) <> 0

        Try
            conv = CloughDX(nkType, SoilProperty, Load, Wall, SoilSPT, Flexibility, ListJoint,
                            InpProject, dyres, dycur, k, FEM_Elements, JumpLoad, PushOver,
                            TransMatrixExists, fex, frmopst, Create_LoadDisp, fem_loaddisp,
                            PileProperty, wc, MyTable)
            ' The flag is stored before branching, so a non-converged result is still recorded on
            ' the stage.
            Wall.de = conv
            If conv Then
                Wall.db = dycur
                ' One unit-system code multiplies by a fixed factor, and codes at or above a
                ' resource threshold use the project's Scale. Any other code leaves dyres as
                ' CloughDX returned it.
                Select Case InpProject.UnitSystem
                    Case BinaryResources.GetInt(0)
                        dyres *= BinaryResources.GetDouble(95)
                    Case Is >= BinaryResources.GetInt(3)
                        dyres *= InpProject.Scale
                End Select
                Wall.da = dyres
            Else
                ' On a non-converged result, both values are overwritten with the default rather
                ' than left as whatever CloughDX put in dyres and dycur.
                Wall.db = BinaryResources.GetDouble(3)
                Wall.da = BinaryResources.GetDouble(3)
            End If
        Catch ex As Exception
            ' Resets all three stage fields if CloughDX itself throws, so no stage keeps results
            ' from an earlier run.
            Wall.de = BinaryResources.GetInt(1) <> 0
            Wall.da = BinaryResources.GetDouble(3)
            Wall.db = BinaryResources.GetDouble(3)
            Exit Sub
        End Try

    End Sub

End Module
