Imports SteelDesignModule
Imports pe
Imports gs
Imports WallDesign
Imports WallAnalysis
Imports MathNet.Numerics

Partial Module SummaryTableBuilder

    ' Wall.WallType codes of the redesign routines, as the wall design module numbers them
    ' (0 soldier pile, 1 sheet pile, 10 timber sheet pile).
    Private Enum enumWallType
        SoldierPile = 0
        SheetPile = 1
        ''' <summary>
        ''' Walls(li).WallType is matched by value in the Select Case of RedesignWallNew, so any
        ''' code without its own Case there, including soldier piles, runs the Case Else steel beam
        ''' path.
        ''' </summary>
        TimberSheetPile = 10
    End Enum
    ' SteelBeamSection.Type codes as the steel beam lists load them: 0 the I (W) shapes, 2 the
    ' channel rows (C and T); 1 the pipe (the code RescaleSteelPipe takes). Color is the channel
    ' code too: its branch doubles the forces of a double channel.
    Private Enum EnumSteelSectionType
        W = 0
        ''' <summary>
        ''' Only this code is routed to Optimize_Steel_Pipe. Codes 0 and 2 go to
        ''' Optimize_Steel_Beam, and any other type code leaves Fn False, so failure is reported.
        ''' </summary>
        Pipe = 1
        Channel = 2
        Color = 2
    End Enum
    ''' <summary>
    ''' Finds the governing section and wall for wall i of section j, then redesigns it. Non-panel
    ''' walls get reinforced concrete or RT reinforcement. Panel elements get a sheet pile, timber
    ''' or steel member. The result is written into ExgenInfo, the text is appended to MainOutput,
    ''' and message boxes are shown only when DoNotFixToCriteria is True. Paths that do not leave
    ''' early end with the lagging thickness step.
    ''' </summary>
    Public Sub RedesignWallNew(ByRef i As Integer, ByRef j As Integer, ByRef DoNotReDesign_Center As Boolean, ByRef vn As Integer, ByRef vI() As DesignSection, ByRef DoNotFixToCriteria As Boolean, ByRef MainOutput As String, ByRef ExgenInfo As CountryLookup.ProjectModel, ByRef UseMultiThreadOptimize As Boolean, Optional ByVal numOfThreads As Integer = -1)
        ' p: this routine's table of the program's hidden strings (stubs/HiddenStrings).
        Dim p As New HiddenStringTable("p")
        Dim sMessage As String = ""
        ' The prompt appears only for a wall that uses an RT wall while DoNotFixToCriteria is
        ' True. Otherwise control goes straight to the critical search.
        If vI(j).Walls(i).MyWall.UseRT_Wall = True Then
            If DoNotFixToCriteria = True Then
                If vI(j).Walls(i).TieRods.Type = pe.enumDiaphragmType.PanelElement Then
                    sMessage = "Redesign flag is set off for this wall element. Do you wish to turn it back on?"
                    Dim Res As Microsoft.VisualBasic.MsgBoxResult = MsgBox(sMessage, MsgBoxStyle.YesNo, Title:=UnitConversions.AppTitle & p(738))
                    ' A result of 6 is MsgBoxResult.Yes, so Yes leaves at once. Any other answer
                    ' on a panel element runs the gravity wall optimizer and then leaves. Both
                    ' exits skip everything below, including the lagging step.
                    If Res = 6 Then
                        Exit Sub
                    Else
                        WallOptimizers.GravityWallOptimizer.OptimizeGravityWall(j, i, ExgenInfo)
                        Exit Sub
                    End If
                Else
                    sMessage = "Redesign flag is set off for this wall. Do you wish to turn it back on?"
                    Dim Res As Microsoft.VisualBasic.MsgBoxResult = MsgBox(sMessage, MsgBoxStyle.YesNo, Title:=UnitConversions.AppTitle & p(739))
                    ' On a non-panel wall, a No answer does not exit, so control falls through to
                    ' the full redesign below.
                    If Res = 6 Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        sMessage = ""
        Dim MessageStr As String = ""

        Dim HasRConcrete As Boolean = False
        Dim DetCriticalV() As Integer, DetCriticalVn() As Integer
        Dim DetCriticalSetting As Boolean() = Nothing
        Dim DetCriticalFs As Double
        Dim DetCriticalI As Integer, DetCriticalS As Integer, DetCriticaljj As Integer
        Dim ItIsBracedWall As Boolean, UseSameCodeForAllRCWall As Boolean
        Dim DetCriticalVn2 As Integer, DetCriticalFs2 As Double
        Dim DetCriticalI2 As Integer, DetCriticalS2 As Integer
        Dim ItIsLaggedWall As Boolean
        Dim DetCriticalFsRC As Double

        ' The two (section, wall) index pairs returned ByRef, DetCriticalI/DetCriticalS and
        ' DetCriticalI2/DetCriticalS2, index vI and its Walls in the concrete path below. Panel
        ' elements run a second, shorter search of their own.
        DetermineCriticalWallOrWallement(i, j, DoNotReDesign_Center, vn, vI, DetCriticalV, DetCriticalVn, DetCriticalSetting,
                                  DetCriticalFs, DetCriticalI, DetCriticalS, ItIsLaggedWall, DetCriticaljj, DetCriticalFs2,
                                  DetCriticalI2, DetCriticalS2, ItIsBracedWall, DetCriticalVn2)

        Dim oC As New ShearDesign.ShearCalculator
        Dim wr2 As New SoilCodeDefaults.SoilCodeSet(0)
        Dim FS2 As Double = 1

        ' Both descriptions are built before any redesign. sWall2 stays as the old section text in
        ' every success message, while sWall is rebuilt from the wall section after a successful
        ' optimization.
        Dim sWall As String = RETURN_WallStringSTR(vI(DetCriticalI).GetWallSection(DetCriticalS, ExgenInfo), p(12), vI(DetCriticalI).ProjectInfo.UnitSystem, vI(DetCriticalI).ProjectInfo, vI(DetCriticalI), DetCriticalS, True, ExgenInfo)
        Dim sWall2 As String = RETURN_WallStringSTR(vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo), p(12), vI(DetCriticalI2).ProjectInfo.UnitSystem, vI(DetCriticalI2).ProjectInfo, vI(DetCriticalI2), DetCriticalS2, True, ExgenInfo)

        ' The reinforced concrete check and its code settings come from the second critical pair.
        ' The result is overridden to True below for RT walls.
        HasRConcrete = WallDesign.WallUsesRConcrete(vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo), UseSameCodeForAllRCWall, DetCriticalFsRC, vI(DetCriticalI2).ProjectInfo)

        ' Redesign_Wall_DetCriticalFull fills these arrays ByRef, and only element 0 of each is
        ' read later. DetCriticalSV(0) and DetCriticalIIV(0) serve as stage indexes into
        ' Walls(0).Stages. DetCriticaljjV(0) and DetCriticalIV(0) serve as the first index into
        ' the RES result tables.
        Dim DetCriticalMn() As Double, DetCriticalMp() As Double, DetCriticalPn() As Double, DetCriticalPp() As Double
        Dim DetCriticaljjV() As Integer, DetCriticalIV() As Integer, DetCriticalSV() As Integer, DetCriticalIIV() As Integer, DetCriticalIIII() As Integer
        Dim DetCriticalMx() As Double, DetCriticalPx() As Double, DetCriticalNodeX() As Integer, DetCriticalStageX() As Integer
        'This subroutine only finds critical moment, shear, and axial loads or stresses for a Sheet pile wall
        RedesignHelpers.Redesign_Wall_DetCriticalFull(vI(DetCriticalI2).Walls(DetCriticalS2).Settings, vI(DetCriticalI2), DetCriticalMn, DetCriticalMp, DetCriticalPn, DetCriticalPp, DetCriticaljjV, DetCriticalIV, DetCriticalSV, DetCriticalIIV, DetCriticalIIII, DetCriticalS2, vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo), ExgenInfo.GeneralInfo)
        ' MultCodeIndex stays 0 unless the first stage of wall 0 uses multiple codes. In that case
        ' it takes the CodeIndex of the first included code, and Return_TempUserCode later loads
        ' that code set into wr2.
        Dim MultCodeIndex As Integer
        If vI(DetCriticalI2).Walls(0).Stages(0).UseMultipleCodes = True Then
            For k As Integer = 0 To vI(DetCriticalI2).Walls(0).Stages(0).MultCode.Count - 1
                If vI(DetCriticalI2).Walls(0).Stages(0).Mult_CodesIsIncluded(k) = True Then
                    MultCodeIndex = vI(DetCriticalI2).Walls(0).Stages(0).MultCode(k).CodeIndex
                    Exit For
                End If
            Next
        End If
        Dim SteelUFactor As String = "", SSheetName As String = "", ConcUFactor As String = ""
        ' An RT wall forces the concrete path even when WallUsesRConcrete returned False.
        If vI(j).Walls(i).MyWall.UseRT_Wall = True Then
            HasRConcrete = True
        End If
        ' A non-panel wall is designed here only when HasRConcrete is True; otherwise nothing
        ' changes and control reaches the lagging step. Panel elements take the sheet pile, timber
        ' and steel branch further down.
        If vI(j).Walls(i).TieRods.Type <> pe.enumDiaphragmType.PanelElement Then
            If HasRConcrete = True Then
                oC.PassConcreteCodeSettings(SlabDesign.MaterialCodes(vI(DetCriticalI2).ConcCodeIndex), vI(DetCriticalI2).ConcCodeIndex)
                Dim Forcingall_bar_sizes_equal_boolean As Boolean = vI(DetCriticalI2).AnalysisSettings.IgnoreMinColumnReinforcement
                ' Fs and DetCriticalP are paired by index: entry 0 is the tension case and its
                ' factor, and entry 1 is the compression case.
                Dim Fs(1) As Double
                Dim DetCriticalP(1) As BeamLoadFunctions.BeamLoad
                DetCriticalP(0) = New BeamLoadFunctions.BeamLoad
                DetCriticalP(1) = New BeamLoadFunctions.BeamLoad
                If vI(DetCriticalI2).Walls(DetCriticalS2).MyWall.UseRT_Wall = True Then
                    WallStressCalculator.OptimizeReinforcementBasedOnPoint(vI(DetCriticalI2).Walls(DetCriticalS2).Settings, vI(DetCriticalI2), vI(DetCriticalI2).Walls(i).TieRods, Nothing, DetCriticaljjV(0), DetCriticalSV(0), DetCriticalIV(0), DetCriticalIIV(0), vI(DetCriticalI2).AnalysisSettings, ExgenInfo, ExgenInfo.WallDataItems(vI(j).Walls(i).MyWall.MyRT_WallIndex))
                Else
                    RedesignHelpers.Redesign_Wall_DetCriticalFull(vI(DetCriticalI2).Walls(DetCriticalS2).Settings, vI(DetCriticalI2), DetCriticalMx, DetCriticalMp, DetCriticalPx, DetCriticalPp, DetCriticaljjV, DetCriticalNodeX, DetCriticalSV, DetCriticalStageX, DetCriticalIIII, DetCriticalS2, vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo), ExgenInfo.GeneralInfo)
                End If
                If vI(DetCriticalI).Walls(DetCriticalS).MyWall.UseRT_Wall = True Then
                    ' When both critical pairs point to the same section, the point optimizer has
                    ' already run above and is not repeated.
                    If DetCriticalI <> DetCriticalI2 Then
                        WallStressCalculator.OptimizeReinforcementBasedOnPoint(vI(DetCriticalI).Walls(DetCriticalS2).Settings, vI(DetCriticalI), vI(DetCriticalI).Walls(i).TieRods, Nothing, DetCriticaljjV(0), DetCriticalSV(0), DetCriticalIV(0), DetCriticalIIV(0), vI(DetCriticalI).AnalysisSettings, ExgenInfo, ExgenInfo.WallDataItems(vI(j).Walls(i).MyWall.MyRT_WallIndex))
                    End If
                Else
                    RedesignHelpers.Redesign_Wall_DetCriticalFull(vI(DetCriticalI).Walls(DetCriticalS).Settings, vI(DetCriticalI), DetCriticalMn, DetCriticalMx, DetCriticalPn, DetCriticalPx, DetCriticalNodeX, DetCriticalIV, DetCriticalStageX, DetCriticalIIV, DetCriticalIIII, DetCriticalS, vI(DetCriticalI).GetWallSection(DetCriticalS, ExgenInfo), ExgenInfo.GeneralInfo)
                End If

                ' RT walls finish with heel and toe reinforcement and leave here, skipping the
                ' diaphragm design and the lagging step.
                If vI(j).Walls(i).MyWall.UseRT_Wall = True Then
                    WallStressCalculator.OptimizeRTheelToeReinforcement(vI, i, j, ExgenInfo)
                    Exit Sub
                End If

                ' The diaphragm design runs only when DetCriticalIIII holds a single entry (upper
                ' bound 0). With more entries, this branch designs nothing further.
                If DetCriticalIIII.GetUpperBound(0) = 0 Then
                    Dim temp1 = CType(0, pe.enumDiaphragmType)
                    Dim Diaphragm As New SectionModule.ConcreteSection(temp1)
                    ' Diaphragmk maps the section's local wall index to the project-wide wall
                    ' list, so the optimized diaphragm can be written back there.
                    Dim Diaphragmk As Integer = vI(DetCriticalI2).MyWallIndex(DetCriticalS2)

                    ' The project wall's first diaphragm is copied into the working Diaphragm,
                    ' which is then retyped. The reverse Copy calls after a successful
                    ' optimization are what change the project data.
                    ExgenInfo.Walls(Diaphragmk).Diaphragm(0).Copy(Diaphragm)
                    Dim WallIsUsedAsAWall As Boolean
                    ' Wall elements get Diaphragm.Type 0 and all other walls get Type 4. The
                    ' matching WallIsUsedAsAWall flag is passed to OptimizeConcreteSection along
                    ' with the diaphragm.
                    If ExgenInfo.Walls(Diaphragmk).WallType = enumWallType.WallElement Then
                        WallIsUsedAsAWall = False
                        Dim temp3 = CType(0, pe.enumDiaphragmType)
                        Diaphragm.Type = temp3
                    Else
                        WallIsUsedAsAWall = True
                        Dim temp2 = CType(4, pe.enumDiaphragmType)
                        Diaphragm.Type = temp2
                    End If
                    Dim k As Integer = 0
                    ' Case 0 carries only the negative-side axial force and moment. Weak-axis
                    ' moment, torsion and both shears are zero.
                    With DetCriticalP(k)
                        .AxialForce = DetCriticalPn(0)
                        .MomentX = DetCriticalMn(0)
                        .MomentY = 0
                        .Torsion = 0
                        .ShearX = 0
                        .ShearY = 0
                    End With
                    'TENSION WALL
                    'Option 1
                    FS2 = 1
                    ' The factor is chosen by precedence: it starts at 1, the stage's FS_STR_Wall
                    ' replaces it when UseWallFS is set, and the code case F_Wall replaces that
                    ' when its own UseWallFS is set. For example, a stage factor of 1.5 and a code
                    ' factor of 1.3, both switched on, give 1.3.
                    If vI(DetCriticalI).Walls(0).Stages(DetCriticalIIV(0)).UseWallFS = True Then FS2 = vI(DetCriticalI2).Walls(0).Stages(DetCriticalIIV(0)).FS_STR_Wall
                    Call vI(DetCriticalI).Return_TempUserCode(DetCriticalIIV(0), MultCodeIndex, wr2)
                    If wr2.Cases(0).UseWallFS = True Then FS2 = wr2.Cases(0).F_Wall
                    Fs(0) = FS2
                    k = 1
                    Fs(1) = 1
                    With DetCriticalP(k)
                        .AxialForce = DetCriticalPp(0)
                        ' MomentX is the negated positive moment, so a DetCriticalMp(0) of 120
                        ' enters as -120, while the axial force keeps its sign.
                        .MomentX = -DetCriticalMp(0)
                        .MomentY = 0
                        .Torsion = 0
                        .ShearX = 0
                        .ShearY = 0
                    End With
                    'COMPRESSION WALL
                    'Option 1
                    FS2 = 1
                    If vI(DetCriticalI2).Walls(0).Stages(DetCriticalSV(0)).UseWallFS = True Then FS2 = vI(DetCriticalI2).Walls(0).Stages(DetCriticalSV(0)).FS_STR_Wall
                    Call vI(DetCriticalI2).Return_TempUserCode(DetCriticalIIV(0), MultCodeIndex, wr2)
                    If wr2.Cases(0).UseWallFS = True Then FS2 = wr2.Cases(0).F_Wall
                    Fs(1) = FS2
                    Dim MinBarSize As Double, MaxBarSize As Double
                    ' A named bar is looked up again in the country rebar list to refresh its
                    ' diameter. An unnamed bar leaves the size at 0.
                    If vI(DetCriticalI2).AnalysisSettings.WL_MinBar.Name IsNot Nothing Then
                        vI(DetCriticalI2).AnalysisSettings.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), vI(DetCriticalI2).AnalysisSettings.WL_MinBar.Name)
                        MinBarSize = vI(DetCriticalI2).AnalysisSettings.WL_MinBar.Diameter
                    End If
                    If vI(DetCriticalI2).AnalysisSettings.WL_MaxBar.Name IsNot Nothing Then
                        vI(DetCriticalI2).AnalysisSettings.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), vI(DetCriticalI2).AnalysisSettings.WL_MaxBar.Name)
                        MaxBarSize = vI(DetCriticalI2).AnalysisSettings.WL_MaxBar.Diameter
                    End If
                    ' A maximum of 0, from an unnamed bar or a zero diameter, is replaced by the
                    ' largest diameter in the rebar list; bars of 10, 16 and 25 give 25.
                    ' MinBarSize has no such fallback and is passed as 0 when unnamed.
                    If MaxBarSize = 0 Then
                        For Each RR In CountryLookup.Rebars()
                            MaxBarSize = Math.Max(MaxBarSize, RR.Diameter)
                        Next
                    End If
                    ' The working Diaphragm is optimized against both load cases and their factors
                    ' together. True leads to the write-back and a success message. False leads to
                    ' the failure message and an exit that skips the lagging step.
                    Dim ConcreteOptimized As Boolean = oC.OptimizeConcreteSection(Diaphragm, WallIsUsedAsAWall, SlabDesign.MaterialCodes(vI(DetCriticalI2).ConcCodeIndex), vI(DetCriticalI2).ConcCodeIndex, vI(DetCriticalI2).ExamineHighSeismicReinfRequire, vI(DetCriticalI2).ProjectInfo, 1, True, Fs, DetCriticalP, MinBarSize, MaxBarSize, ExgenInfo.RebarSteel, ExgenInfo.Concrete, ConcUFactor, vI(DetCriticalI2).SizeStandard, True, True, 1, -1, 3, Forcingall_bar_sizes_equal_boolean)
                    If ConcreteOptimized = True Then
                        ' The result is written to both the project wall and the section's wall so
                        ' the two stay in step. sWall is rebuilt afterwards so the message shows
                        ' the new section.
                        Diaphragm.Copy(ExgenInfo.Walls(Diaphragmk).Diaphragm(0))
                        Diaphragm.Copy(vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo).Diaphragm(0))
                        sWall = RETURN_WallStringSTR(vI(DetCriticalI2).GetWallSection(DetCriticalS2, ExgenInfo), p(12), vI(DetCriticalI2).ProjectInfo.UnitSystem, vI(DetCriticalI2).ProjectInfo, vI(DetCriticalI2), DetCriticalS2, False, ExgenInfo)
                        MessageStr = p(333) & sWall2 & p(12)
                        MessageStr &= p(699)
                        MessageStr = MessageStr & p(12) & sWall
                        ' The box is shown only when DoNotFixToCriteria is True. On success the
                        ' text is also appended to MainOutput, while the failure path exits before
                        ' any append.
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(331))
                        End If
                    Else
                        MessageStr = p(340)
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(333))
                        End If
                        Exit Sub
                    End If

                    MainOutput &= MessageStr
                End If
            End If


        Else
            'This ia a plate Element and may be lagged
            Dim DetCriticalFsP As Double, DetCriticalIP As Integer, DetCriticalSP As Integer, ItIsLaggedWall2 As Boolean
            ' Panel elements run the shorter search again, giving DetCriticalIP/DetCriticalSP. The
            ' earlier pairs affect this path only through sWall2 in the messages and through the
            ' arrays when DoNotReDesign_Center is True.
            DetermineCriticalWallOrWallement(i, j, DoNotReDesign_Center, vn, vI, DetCriticalV, DetCriticalVn, DetCriticalSetting,
                                  DetCriticalFsP, DetCriticalIP, DetCriticalSP, ItIsLaggedWall2)
            Dim UnbracedLengthP As Double, UnbracedLengthN As Double
            ' With DoNotReDesign_Center True, the critical arrays keep the values from the search
            ' at the top. Both unbraced lengths then stay 0 and are raised to 1 below.
            If DoNotReDesign_Center = False Then
                Call RedesignHelpers.Redesign_Wall_DetCriticalFull(vI(DetCriticalIP).Walls(DetCriticalSP).Settings, vI(DetCriticalIP), DetCriticalMn, DetCriticalMp, DetCriticalPn, DetCriticalPp, DetCriticaljjV, DetCriticalIV, DetCriticalSV, DetCriticalIIV, DetCriticalIIII, DetCriticalSP, vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo), ExgenInfo.GeneralInfo)
                Call DetermineUnbracedLengthsAtWallElevation(vI(DetCriticalIP), DetCriticalSP, DetCriticalSV(0), DetCriticalIIV(0), DetCriticaljjV(0), DetCriticalIV(0), UnbracedLengthP, UnbracedLengthN, ExgenInfo)
            End If
            Dim WForce As New BeamLoadFunctions.BeamLoad
            Dim Sbasic As New SteelBeamXml.SteelBeamSection
            Dim Lbidge As New SteelBeamXml.BeamCheckData

            ' Lbidge starts with zero load and unit factors. Lb, Lx, Ly and Ltotal are set
            ' afterwards from whichever side governs.
            Lbidge.AppliedLoad = 0 : Lbidge.PhiFactor = 0 : Lbidge.Eccentricity = 1
            Lbidge.FlexuralCapacity = 1 : Lbidge.ShearCapacity = 1 : Lbidge.Kx = 1 : Lbidge.Ky = 1

            Lbidge.IsBraced = False : Lbidge.PhiFactor = 0 : Lbidge.IsSwayFrame = False

            Dim myOptimizer As New SteelDesignModule.SteelOptimizer
            Dim Fn As Boolean
            Dim UseSecondCritical As Boolean
            ' li is the project-wide wall index used to read and write the section, wall type,
            ' material and spacings.
            Dim li As Integer = vI(DetCriticalIP).MyWallIndex(DetCriticalSP)
            ' The two stress checks are read at the positive-side and negative-side critical
            ' points. The larger one decides which side's moment, axial force and shear are
            ' designed for. A tie such as 0.8 and 0.8 goes to the negative side.
            Dim StressCheckP As Double = vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.StressCheck(DetCriticaljjV(0), DetCriticalSV(0))
            Dim StressCheckN As Double = vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.StressCheck(DetCriticalIV(0), DetCriticalIIV(0))
            ' Service codes keep FS2 at 1. Timber sheet piles take the service flag from the
            ' timber code instead of the steel code.
            Dim IsService As Boolean = SteelCodes.CodeRecords(vI(DetCriticalIP).SteelCodeIndex).IsService
            If ExgenInfo.Walls(li).WallType = enumWallType.TimberSheetPile Then
                IsService = TimberDesignModule.TimberDesignCodes(vI(DetCriticalIP).ConcCodeUlt).IsService
            End If
            If StressCheckP > StressCheckN Then
                FS2 = 1
                If IsService = False Then
                    If vI(DetCriticalIP).Walls(0).Stages(DetCriticalSV(0)).UseWallFS = True Then FS2 = vI(DetCriticalIP).Walls(0).Stages(DetCriticalSV(0)).FS_STR_Wall
                    Call vI(DetCriticalIP).Return_TempUserCode(DetCriticalIIV(0), MultCodeIndex, wr2)
                    If wr2.Cases(0).UseWallFS = True Then FS2 = wr2.Cases(0).F_Wall
                End If
                If IsService = False Then
                    If vI(DetCriticalIP).Walls(0).Stages(DetCriticalSV(0)).UseWallFS = True Then FS2 = vI(DetCriticalIP).Walls(0).Stages(DetCriticalSV(0)).FS_STR_Wall
                    Call vI(DetCriticalIP).Return_TempUserCode(DetCriticalIIV(0), MultCodeIndex, wr2)
                    If wr2.Cases(0).UseWallFS = True Then FS2 = wr2.Cases(0).F_Wall
                End If
                ' Only the moment is scaled by FS2; axial force and shear are not. Shear is the
                ' larger magnitude at the element's two ends, so ShearI -40 and ShearJ 25 give 40.
                WForce.MomentX = DetCriticalMp(0) * FS2 : WForce.MomentY = 0 : WForce.AxialForce = DetCriticalPp(0) : WForce.ShearX = Math.Max(Math.Abs(vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.ShearI(DetCriticaljjV(0), DetCriticalSV(0))), Math.Abs(vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.ShearJ(DetCriticaljjV(0), DetCriticalSV(0))))
                ' A zero unbraced length becomes 1, so the check data never receives a zero
                ' length.
                If UnbracedLengthP = 0 Then UnbracedLengthP = 1
                Lbidge.Lb = UnbracedLengthP : Lbidge.Lx = UnbracedLengthP : Lbidge.Ly = UnbracedLengthP : Lbidge.Ltotal = UnbracedLengthP
            Else
                FS2 = 1
                ' UseSecondCritical records that the negative side governs. The sheet pile
                ' corrosion step reads it to choose the stage and elevation.
                UseSecondCritical = True
                If IsService = False Then
                    If vI(DetCriticalIP).Walls(0).Stages(DetCriticalIIV(0)).UseWallFS = True Then FS2 = vI(DetCriticalIP).Walls(0).Stages(DetCriticalIIV(0)).FS_STR_Wall
                    Call vI(DetCriticalIP).Return_TempUserCode(DetCriticalIIV(0), MultCodeIndex, wr2)
                    If wr2.Cases(0).UseWallFS = True Then FS2 = wr2.Cases(0).F_Wall
                End If
                WForce.MomentX = DetCriticalMn(0) * FS2 : WForce.MomentY = 0 : WForce.AxialForce = DetCriticalPn(0) : WForce.ShearX = Math.Max(Math.Abs(vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.ShearI(DetCriticalIV(0), DetCriticalIIV(0))), Math.Abs(vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.ShearJ(DetCriticalIV(0), DetCriticalIIV(0))))
                If UnbracedLengthN = 0 Then UnbracedLengthN = 1
                Lbidge.Lb = UnbracedLengthN : Lbidge.Lx = UnbracedLengthN : Lbidge.Ly = UnbracedLengthN : Lbidge.Ltotal = UnbracedLengthN
            End If
            ' The single WL_SP_KeepWithinLimits setting feeds the seismic flag and both limit
            ' flags for the beam and pipe optimizers.
            Dim HighSeismicReinfRequirements As Boolean = vI(DetCriticalIP).AnalysisSettings.WL_SP_KeepWithinLimits
            Dim KeepWithinLimits As Boolean = HighSeismicReinfRequirements
            Dim DZ_Plus As Double = vI(DetCriticalIP).AnalysisSettings.WL_SP_Dplus
            Dim DZ_Minus As Double = vI(DetCriticalIP).AnalysisSettings.WL_SP_Dminus
            Dim WallMatNum As Integer = ExgenInfo.Walls(li).SteelMatIndex
            SteelUFactor = SteelDesignModule.ReportFooter
            If UnitConversions.ShowRevision Then
                SteelUFactor = SteelDesignModule.ReportFooter
            End If
            ' SSheetName joins the section and wall indexes with a stored separator and is passed
            ' to the sheet pile and pipe optimizers.
            SSheetName = CStr(DetCriticalIP) & p(804) & CStr(DetCriticalSP)
            Select Case ExgenInfo.Walls(li).WallType
                Case enumWallType.SheetPile
                    Dim SheetP As SheetPileTools.SheetPileSection
                    Dim ExtraWallInfo As New FormulaFormatting.FractionBuilder
                    Dim Forcingall_bar_sizes_equal_boolean_ As Boolean = (vI(DetCriticalIP).AnalysisSettings.WL_SH_KeepSameMan)
                    Dim ManS As String = ExgenInfo.Walls(li).Sheet.Manufacturer
                    SheetP = ExgenInfo.Walls(li).Sheet
                    ' Sheet piles and steel beams override Lb and Ly with the wall's own Lb. Lx
                    ' and Ltotal keep the unbraced length chosen above.
                    Lbidge.Lb = ExgenInfo.Walls(li).Lb : Lbidge.Ly = ExgenInfo.Walls(li).Lb

                    Dim Fil As Double
                    Dim bl As Double
                    ' Corrosion is examined at the stage and elevation of the governing side. bl
                    ' is returned ByRef by AdjustSheetBeamProperties, stays 0 when corrosion is
                    ' off, and is passed on to the optimizer.
                    If UseSecondCritical = False Then
                        If vI(DetCriticalIP).Walls(DetCriticalSP).Stages(DetCriticalSV(0)).ShearSettings.ExamineCorrosion = True Then
                            Dim b As New SteelBeamXml.SteelBeamSection
                            Fil = vI(DetCriticalIP).Walls(0).Stages(DetCriticalSV(0)).ShearSettings.AdjustSheetBeamProperties(b, vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.EL(DetCriticaljjV(0)), vI(DetCriticalIP).Walls(DetCriticalSP).Stages(DetCriticalSV(0)), DetCriticalSV(0), vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo).Sheet, bl, vI(DetCriticalIP).Walls(DetCriticalSP).MyWall.X, ExtraWallInfo, vI(DetCriticalIP).ProjectInfo)
                        End If
                    ElseIf vI(DetCriticalIP).Walls(DetCriticalSP).Stages(DetCriticalIIV(0)).ShearSettings.ExamineCorrosion = True Then
                        Dim b As New SteelBeamXml.SteelBeamSection
                        Fil = vI(DetCriticalIP).Walls(DetCriticalSP).Stages(DetCriticalSV(0)).ShearSettings.AdjustSheetBeamProperties(b, vI(DetCriticalIP).Walls(DetCriticalSP).Settings.RES.EL(DetCriticalIV(0)), vI(DetCriticalIP).Walls(DetCriticalSP).Stages(DetCriticalIIV(0)), DetCriticalIIV(0), vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo).Sheet, bl, vI(DetCriticalIP).Walls(DetCriticalSP).MyWall.X, ExtraWallInfo, vI(DetCriticalIP).ProjectInfo)
                    End If
                    ' An empty SheetPileSections list selects the overload that takes
                    ' numOfThreads. Otherwise the listed sections are passed in its place.
                    If PileOptimizer.OptimizationSettings.SheetPileSections.Count = 0 Then
                        Fn = myOptimizer.Optimize_Steel_SheetPile(SheetP, WForce, Lbidge, sMessage, SteelCodes.CodeRecords(vI(DetCriticalIP).SteelCodeIndex), Forcingall_bar_sizes_equal_boolean_, ManS, vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, WallMatNum, 1, SteelUFactor, SSheetName, bl, vI(DetCriticalIP).Walls(DetCriticalSP).MyWall.WallSpacing(), ExgenInfo, UseMultiThreadOptimize, numOfThreads)
                    Else
                        Fn = myOptimizer.Optimize_Steel_SheetPile(SheetP, WForce, Lbidge, sMessage, SteelCodes.CodeRecords(vI(DetCriticalIP).SteelCodeIndex), Forcingall_bar_sizes_equal_boolean_, ManS, vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, WallMatNum, 1, SteelUFactor, SSheetName, bl, vI(DetCriticalIP).Walls(DetCriticalSP).MyWall.WallSpacing(), ExgenInfo, UseMultiThreadOptimize, PileOptimizer.OptimizationSettings.SheetPileSections)
                    End If

                    ' Only success writes SheetP back to the wall. On failure the old sheet is
                    ' kept, the failure text is still appended, and control continues to the
                    ' lagging step.
                    If Fn = True Then
                        ExgenInfo.Walls(li).Sheet = SheetP
                        sWall = RETURN_WallStringSTR(vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo), p(12), vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, vI(DetCriticalIP), DetCriticalSP, False, ExgenInfo)
                        MessageStr = p(333) & sWall2 & p(12)
                        MessageStr &= p(344)
                        MessageStr &= sWall
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(331))
                        End If
                    Else
                        MessageStr = p(340)
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(333))
                        End If
                    End If
                    MainOutput &= MessageStr
                Case enumWallType.Gravity
                Case enumWallType.TimberSheetPile
                    ' No write-back follows this call, so the new section reaches sWall only
                    ' through what the routine changes in the section it receives. Lbidge.Lx is
                    ' passed for both lengths.
                    Fn = WallDesign.Redesign_Wall_TimberSheetPile(vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo), DetCriticalSV(0), DetCriticaljjV(0), DetCriticalIIV(0), DetCriticalIV(0), Lbidge.Lx, Lbidge.Lx, vI(DetCriticalIP).ConcCodeUlt, vI(DetCriticalIP).AnalysisSettings, vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP), DetCriticalSP, vI(DetCriticalIP).Walls(DetCriticalSP).Settings, False, ExgenInfo)

                    If Fn = True Then
                        sWall = RETURN_WallStringSTR(vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo), p(12), vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, vI(DetCriticalIP), DetCriticalSP, False, ExgenInfo)
                        MessageStr = p(333) & sWall2 & p(12)
                        MessageStr &= p(344)
                        MessageStr &= sWall
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(331))
                        End If
                    Else
                        MessageStr = p(340)
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(333))
                        End If
                    End If
                    MainOutput &= MessageStr
                Case Else
                    'It is a steel beam
                    Dim Tp As Double, KTop2 As Double, Tpmin2 As Double
                    ' Sbasic is the working beam; the wall's beam is replaced only after a
                    ' successful optimization.
                    Sbasic = ExgenInfo.Walls(li).Beam
                    Lbidge.Lb = ExgenInfo.Walls(li).Lb : Lbidge.Ly = ExgenInfo.Walls(li).Lb

                    ' With KeepWithinLimits, the depth window is the current D plus DZ_Plus down
                    ' to D minus DZ_Minus, so D 14, plus 2 and minus 4 gives 10 to 16. Otherwise
                    ' the lower bound is STR_DPmin and the upper bound is twice that.
                    If KeepWithinLimits = True Then
                        Tp = Sbasic.D + DZ_Plus
                        KTop2 = Sbasic.D - DZ_Minus
                    Else 'Keep sect in Tpmin and Tpmax
                        KTop2 = vI(DetCriticalIP).AnalysisSettings.STR_DPmin
                        Tp = KTop2 * 2
                    End If
                    Dim myPSection As New SteelDesignChecks.BeamChecker
                    ' Both type tests are by value, so the channel code 2 and the W code 0 reach
                    ' the beam optimizer. Any doubling applied to WForce for a double channel is
                    ' not undone later.
                    If ExgenInfo.Walls(li).Beam.Type = enumSteelSectionType.Color Or ExgenInfo.Walls(li).Beam.Type = enumSteelSectionType.W Then
                        Dim myBeamSizes As List(Of Double)
                        If ExgenInfo.Walls(li).UseDoubleChannel Then
                            WForce.MomentX *= 2
                            WForce.AxialForce *= 2
                            WForce.ShearX *= 2
                        End If
                        ' The preferred size list is taken for the wall's own type and handed to
                        ' the beam optimizer with three threads' worth of settings left to it.
                        myBeamSizes = vI(DetCriticalIP).Soils.ReturnPrefferedWallSizeArray(ExgenInfo.Walls(li).WallType, True, vI(DetCriticalIP).ProjectInfo)
                        Fn = myPSection.Optimize_Steel_Beam(Sbasic, WForce, Lbidge, sMessage, SteelCodes.CodeRecords(vI(DetCriticalIP).SteelCodeIndex), HighSeismicReinfRequirements, KeepWithinLimits, Tp, KTop2, vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, vI(DetCriticalIP).SizeStandard, WallMatNum, 1, ExgenInfo.Steel, vI(DetCriticalIP).SteelCodeIndex, UseMultiThreadOptimize, myBeamSizes, 3)
                    End If

                    If ExgenInfo.Walls(li).Beam.Type = enumSteelSectionType.Pipe Then
                        Dim myUnitWeight As Double
                        myUnitWeight = vI(DetCriticalIP).AnalysisSettings.STR_DPs
                        Dim Tpmin As Double = vI(DetCriticalIP).AnalysisSettings.STR_Tpmin
                        Dim Tpmax As Double = vI(DetCriticalIP).AnalysisSettings.STR_Tpmax
                        Dim KeepWithinTpminTpmax As Boolean = False
                        ' The pipe limit switch simply mirrors KeepWithinLimits. Tpmin2 is passed
                        ' without being set here.
                        If KeepWithinLimits = True Then KeepWithinTpminTpmax = True
                        Fn = myPSection.Optimize_Steel_Pipe(Sbasic, WForce, Lbidge, sMessage, SteelCodes.CodeRecords(vI(DetCriticalIP).SteelCodeIndex), KeepWithinTpminTpmax, KeepWithinLimits, Tp, KTop2, myUnitWeight, Tpmin, Tpmax, Tpmin2, vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, WallMatNum, 1, SteelUFactor, SSheetName, ExgenInfo.Steel)
                    End If

                    If Fn = True Then
                        ' The old spacings, width and depth are read before the beam is replaced,
                        ' so the ratios computed from them describe the layout before
                        ' optimization.
                        Dim Sact_ As Double = ExgenInfo.Walls(li).Sact
                        Dim Spass_ As Double = ExgenInfo.Walls(li).Spass
                        Dim S_ As Double = ExgenInfo.Walls(li).S
                        Dim Swater_ As Double = ExgenInfo.Walls(li).Swater
                        Dim W_ As Double = ExgenInfo.Walls(li).Width
                        Dim D_sect As Double = ExgenInfo.Walls(li).Beam.D * vI(DetCriticalIP).ProjectInfo.Span
                        Dim Sact_ratio As Double
                        Dim Spass_ratio As Double
                        If ExgenInfo.Walls(li).WallType = enumWallType.SoldierPile Then
                            ' The wall counts as sized to the pile when depth times Span equals
                            ' Width to two decimals. For example, D 1.25 with Span 12 gives 15.00,
                            ' which matches a width of 15.
                            If Math.Round(D_sect, 2) = Math.Round(W_, 2) Then
                                Sact_ratio = Sact_ / SoldierPileSact(ExgenInfo.Walls(li), vI(DetCriticalIP).ProjectInfo)
                                Spass_ratio = Spass_ / Sact_
                            Else
                                Sact_ratio = Sact_ / Sact_
                                Spass_ratio = Spass_ / Sact_
                            End If
                            'record old values based on concrete ratio to piles...then use those ratios to refine S, Sact, and Spass for modified W after running optimization alg
                        End If

                        ' The optimized section is written to the project wall before any width or
                        ' spacing is recomputed, and those steps read the new beam's D and bf.
                        ExgenInfo.Walls(li).Beam = Sbasic
                        If ExgenInfo.Walls(li).WallType = enumWallType.SoldierPile Then
                            If Math.Round(D_sect, 2) = Math.Round(W_, 2) Then
                                ' For a matched soldier pile, the width and spacings are
                                ' re-derived from the stored ratios once the new beam is in place.
                                AutoDimSoldierPileWall(ExgenInfo.Walls(li), vI(DetCriticalIP).ProjectInfo, Spass_ratio, Sact_ratio)
                            End If
                            'refine S, Sact, and Spass for modified W
                        End If

                        Select Case ExgenInfo.Walls(li).WallType
                            Case enumWallType.SoldierPile
                                If Math.Round(D_sect, 2) = Math.Round(W_, 2) Then
                                    AutoDimSoldierPileWall(ExgenInfo.Walls(li), vI(DetCriticalIP).ProjectInfo, Spass_ratio, Sact_ratio)
                                Else
                                    ' An unmatched soldier pile takes its width from the preferred
                                    ' sizes. The target is the section diagonal, sqrt(D² + b²)
                                    ' times Span, where b is bf, or twice bf plus ChannelOffset
                                    ' for a double channel. For example, D 1, bf 0.5, single, Span
                                    ' 12 gives about 13.42.
                                    Dim myBeamSizes = vI(DetCriticalIP).Soils.ReturnPrefferedWallSizeArray(enumWallType.SoldierPile, True, vI(DetCriticalIP).ProjectInfo)
                                    If myBeamSizes IsNot Nothing Then
                                        ' The list is sorted ascending before
                                        ' ReturnSmallestSizeThatFits searches it for the target.
                                        myBeamSizes.Sort()
                                        Dim desSdim As Double
                                        Select Case ExgenInfo.Walls(li).Beam.Type
                                            Case enumSteelSectionType.Color, enumSteelSectionType.Channel
                                                If ExgenInfo.Walls(li).UseDoubleChannel Then
                                                    desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf * 2 + ExgenInfo.Walls(li).ChannelOffset, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                                Else
                                                    desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                                End If
                                            Case enumSteelSectionType.W
                                                desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                        End Select
                                        ' A zero target, when no type case matched, or a zero size
                                        ' returned leaves the width and spacings unchanged.
                                        If desSdim > 0 Then
                                            Dim newDim As Double = PileOptimizer.OptimizationSettings.ReturnSmallestSizeThatFits(desSdim, myBeamSizes)
                                            If newDim > 0 Then
                                                ExgenInfo.Walls(li).Width = newDim
                                                ' S never drops below the new width, and Sact and
                                                ' Spass are rescaled from the old ratios and capped
                                                ' at S. For example, width 18, S 16, Sact_ratio 1
                                                ' and Spass_ratio 0.9 give S 18, Sact 18 and Spass
                                                ' 16.2. Spass is computed from the already updated
                                                ' Sact.
                                                ExgenInfo.Walls(li).S = Math.Max(ExgenInfo.Walls(li).Width, ExgenInfo.Walls(li).S)
                                                ExgenInfo.Walls(li).Sact = ExgenInfo.Walls(li).Width
                                                ExgenInfo.Walls(li).Swater = ExgenInfo.Walls(li).Sact
                                                ExgenInfo.Walls(li).Sact = Math.Min(ExgenInfo.Walls(li).S, ExgenInfo.Walls(li).Sact * Sact_ratio)
                                                ExgenInfo.Walls(li).Spass = Math.Min(ExgenInfo.Walls(li).S, ExgenInfo.Walls(li).Sact * Spass_ratio)
                                            End If
                                        End If
                                    End If
                                End If
                            Case enumWallType.CantileverWall
                                Dim myBeamSizes = vI(DetCriticalIP).Soils.ReturnPrefferedWallSizeArray(enumWallType.YieldingEmbeddedWall, True, vI(DetCriticalIP).ProjectInfo)
                                If myBeamSizes IsNot Nothing Then
                                    myBeamSizes.Sort()
                                    Dim desSdim As Double
                                    Select Case ExgenInfo.Walls(li).Beam.Type
                                        Case enumSteelSectionType.Color, enumSteelSectionType.Channel
                                            If ExgenInfo.Walls(li).UseDoubleChannel Then
                                                desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf * 2 + ExgenInfo.Walls(li).ChannelOffset, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                            Else
                                                desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                            End If
                                        Case enumSteelSectionType.W
                                            desSdim = Math.Sqrt(Math.Pow(ExgenInfo.Walls(li).Beam.D, 2) + Math.Pow(ExgenInfo.Walls(li).Beam.bf, 2)) * vI(DetCriticalIP).ProjectInfo.Span
                                    End Select
                                    If desSdim > 0 Then
                                        Dim newDim As Double = PileOptimizer.OptimizationSettings.ReturnSmallestSizeThatFits(desSdim, myBeamSizes)
                                        If newDim > 0 Then
                                            ExgenInfo.Walls(li).Width = newDim
                                            ' This branch sets S, Sact, Swater and Spass all equal
                                            ' to the new width, with no ratios and no cap.
                                            ExgenInfo.Walls(li).S = newDim
                                            ExgenInfo.Walls(li).Sact = newDim
                                            ExgenInfo.Walls(li).Swater = ExgenInfo.Walls(li).Sact
                                            ExgenInfo.Walls(li).Spass = newDim
                                        End If
                                    End If
                                End If
                        End Select


                        ' The description is rebuilt from the updated wall, so the message pairs
                        ' the old text sWall2 with the new section.
                        sWall = RETURN_WallStringSTR(vI(DetCriticalIP).GetWallSection(DetCriticalSP, ExgenInfo), p(12), vI(DetCriticalIP).ProjectInfo.UnitSystem, vI(DetCriticalIP).ProjectInfo, vI(DetCriticalIP), DetCriticalSP, False, ExgenInfo)
                        MessageStr = p(333) & sWall2 & p(12)
                        MessageStr &= p(344)
                        MessageStr &= sWall
                        If DoNotFixToCriteria = True Then
                            MsgBox(MessageStr, , p(331))
                        End If
                    Else
                        ' Unlike the other branches, the failure text is set only when the box is
                        ' shown. Otherwise MessageStr stays as it was and that value is appended.
                        If DoNotFixToCriteria = True Then
                            MessageStr = p(340)
                            MsgBox(MessageStr, , p(333))
                        End If
                    End If
                    MainOutput &= MessageStr
            End Select
        End If

Conclusion:

        ' Every path that does not exit early ends here, so lagging thickness is optimized after
        ' the wall section, with ExgenInfo.Walls already holding any section written above.
        LaggingDesign.OptimizeLaggingThickness(vI, j, i, DoNotFixToCriteria, ExgenInfo.Walls, ExgenInfo)
    End Sub
End Module
