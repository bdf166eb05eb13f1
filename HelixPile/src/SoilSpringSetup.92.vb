' Recomputes the toe-rotation factor of safety for each calculated wall stage of a design section,
' adjusted by the stage's wall capacity mode. Recalculate_ToeFS_Rotation_LEM loops over stages and
' then walls, and stores the result of FS_Toe_Adjust_ForWallCapacityMode in the stage's
' ToeRotationFS. That function can also lower RequiredToeRotation, ToeRotationFSWithST and
' GoverningFS on the same stage settings object.
Imports DeepEx2

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Returns True at the first wall and stage that uses wall capacity with a mode above 1, such
    ''' as mode 2; mode 1 alone gives False.
    ''' </summary>
    Public Function DesignSectionUsesWallCapacityForFSrotLEM(ByRef myWall As SummaryTableBuilder.DesignSection) As Boolean
        DesignSectionUsesWallCapacityForFSrotLEM = False
        For Ns = 1 To myWall.GetNumberOfStages
            For Nw = 1 To myWall.GetNumberOfWalls
                If myWall.Walls(Nw).Stages(Ns).UsesWallCapacity Then
                    If myWall.Walls(Nw).Stages(Ns).WallCapacityMode > 1 Then Return True
                End If
            Next
        Next

    End Function

    Public Sub Recalculate_ToeFS_Rotation_LEM(ByRef myWall As SummaryTableBuilder.DesignSection)
        For Ns = 1 To myWall.GetNumberOfStages
            For Nw = 1 To myWall.GetNumberOfWalls
                If myWall.Walls(Nw).Stages(Ns).IsCalculated Then
                    myWall.Walls(Nw).Stages(Ns).ToeRotationFS = FS_Toe_Adjust_ForWallCapacityMode(Ns, myWall.Walls(Nw).Settings, myWall.Walls(Nw).Stages(Ns), myWall.Walls(Nw).Stages(Ns).MyXML, myWall, Nw)
                End If
            Next
        Next
    End Sub

    Public Function FS_Toe_Adjust_ForWallCapacityMode(ByRef iStage As Integer, ByRef SI As WallAnalysis.WallSolver, ByRef wRes As StageListHelpers.StageSettings, ByRef xml As FormulaFormatting.FractionBuilder, ByRef myWall As SummaryTableBuilder.DesignSection, ByRef iWall As Integer) As Double
        Dim iToe As Integer, MtopWall As Double
        ' Each early exit returns the existing ToeRotationFS unchanged: no toe capacity, coupled
        ' mode 0, or fewer than three supports.
        If Not wRes.ToeCapacity > 0 Then Return wRes.ToeRotationFS
        If wRes.WallCapacityMode = 0 Then Return wRes.ToeRotationFS
        Dim ListOfSupportsAtWall = myWall.ListOfSupportsAtWall(iWall, iStage, True, True)
        If ListOfSupportsAtWall.Count < 3 Then Return wRes.ToeRotationFS

        ' The last support in the list is taken as the top one, and its elevation picks the result
        ' row iToe.
        Dim iTopSupport As Integer = ListOfSupportsAtWall(ListOfSupportsAtWall.Count - 1)
        Dim SupportElevation = myWall.Supports2(iTopSupport).Elevation

        Dim Fmob = 0.0
        ' just lateral force for unmodified FS rot
        Select Case wRes.WallCapacityMode
            Case 1 'uncoupled
                iToe = WallDesign.Find_iAtEL(SI.RES.EL, SupportElevation)
                If wRes.DR_Side <= 0 Then
                    Fmob = Math.Abs(SI.RES.ForceSide1(iToe, iStage))
                Else
                    Fmob = Math.Abs(SI.RES.ForceSide2(iToe, iStage))
                End If
            Case 0 'coupled
                Return wRes.ToeRotationFS
            Case 2 'MC use mstar from wall
                Fmob = wRes.MStar
                iToe = WallDesign.Find_iAtEL(SI.RES.EL, SupportElevation)
        End Select
        ' Moment 0 is the default row when the mode is neither 1 nor 2. With DR_Side 1, a moment
        ' of -50 gives Mtop 50 and a moment of +50 gives 0.
        Dim Mtop = Math.Max(-SI.RES.Moment(iToe, iStage) * wRes.DR_Side, 0) '1 is North moment is negative
        Dim bUseMtop As Boolean = True

        ' The moment at the top is subtracted and the result floored at zero, so Fmob 80 with Mtop
        ' 50 leaves 30.
        Fmob += -Mtop
        Fmob = Math.Max(Fmob, 0)
        If Fmob = 0 Then Return wRes.ToeRotationFS

        Select Case wRes.ToeDisplacementMode
            Case 0 'coupled toedis
                MtopWall = Mtop_about_i_WallResults(iToe, 1, SI, 0, wRes.DR_Side, myWall.MyWall(iWall), iStage)
            Case 1 'uncoupled
                bUseMtop = False
        End Select

        ' In toe displacement mode 0, Fmob is capped by the wall moment. In any mode other than 0
        ' or 1, MtopWall stays 0 and the cap makes Fmob 0.
        If bUseMtop Then Fmob = Math.Min(Fmob, Math.Abs(MtopWall))

        Dim FS_Rot_LEM = 0.0
        If wRes.ToeRotationLimit > 0 Then

            Dim bDoRot As Boolean = True
            If wRes.Use_FS_Embed And wRes.Use_FS_PAS Then
                ' The stage fields below are then left alone, but FS_Rot_LEM is still returned.
                If wRes.ToeRotationFS < wRes.HorizontalFS Then bDoRot = False
            End If

            ' For example, resisting moment 120, Fmob 30 and limit 100 give (120+30)/100 = 1.5.
            FS_Rot_LEM = (wRes.ToeResistingMoment + Fmob) / wRes.ToeRotationLimit
            If bDoRot Then
                Dim FS_rot = RequiredWallToeRotationFromWallResults(SI, iStage, Fmob)
                If FS_rot > 0 Then
                    wRes.RequiredToeRotation = Math.Min(wRes.RequiredToeRotation, FS_rot)
                    wRes.ToeRotationFSWithST = Math.Min(wRes.ToeRotationFSWithST, FS_Rot_LEM)
                    wRes.GoverningFS = Math.Min(wRes.GoverningFS, wRes.ToeRotationFSWithST)
                    If wRes.UseNativeDepth Then wRes.GoverningFS = Math.Min(wRes.GoverningFS, wRes.ToeRotationFSAtNativeDepth)
                End If
            End If
        Else
            ' With no positive rotation limit, the function returns 99 and leaves the stage fields
            ' unchanged.
            FS_Rot_LEM = 99
        End If

        Return FS_Rot_LEM
    End Function
End Module
