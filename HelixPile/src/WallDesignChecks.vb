''' <summary>
''' Checks wall designs for crack width and shear-reinforcement spacing, and turns the stored crack
''' results into a summary table. The crack-width routines pick the result row with the largest
''' positive value for one load case. They pass it to the concrete code's CrackWidth and write the
''' outcome into per-load-case arrays. GenerateSummaryTable_CrackWidths reads LevelIsFixed,
''' LevelPressure, LevelShearDemand and LevelMoment back, so it needs ExamineCrackWidthsWall to have
''' filled them first. The spacing routines compare vertical shear spacing with a code maximum and a
''' diameter-based minimum, and bar diameter with a code minimum size; the multi-slab routine calls
''' the per-slab overload and folds its outputs into one envelope on Results.RES.
''' </summary>
Module WallDesignChecks
  Public Class WallChecks

  ''' <summary>
  ''' Finds the row with the largest positive SecondaryShear for load case LC and runs the code's
  ''' crack-width check on the diaphragm that row belongs to, storing the outcome in the Level
  ''' arrays at index LC. GovEpsSteel starts at zero, so if no row is positive the check still runs,
  ''' with a zero value, on the diaphragm of row 0.
  ''' </summary>
  Public Shared Sub ExamineCrackWidthsWall(ByRef Wall As WallDesign.Wall,
                                            ByRef LC As Integer,
                                            ByRef DeepExCode As ConcreteCodeDefaults.ConcreteCode, ByRef ShortTerm As String,
                                           ByRef DDBD As ProjectInfoHelper.ProjectInfo2,
                                           ByRef IsHalf As Boolean,
                                           ByRef Summary As SummaryTableBuilder.DesignSection,
                                           ByRef Results As WallAnalysis.WallSolver,
                                           ByRef BYR_Long As MaterialRoutines.Material(),
                                           ByRef BYR_Short As MaterialRoutines.Material())

    Dim IsLongitudinalRebar As Boolean
    Dim McrackedGreaterThanMcr As Boolean = False
    ' Wall types 0, 2 and 3 set the flag; type 4 and any type not listed leave it False.
    Select Case Wall.WallType
      Case 0, 2, 3
        IsLongitudinalRebar = 1
      Case 4
        IsLongitudinalRebar = 0

    End Select

    Dim cl1 As Integer
    Dim c1 As Integer = Results.RES.SecondaryShear.GetUpperBound(0)
    Dim LoadIndex As Integer
    Dim GovEpsSteel As Double
    Dim [DEclare] As Double, _UseGFRP As Boolean
    For cl1 = 0 To c1
      ' The strict comparison keeps the first row when two rows tie for the maximum.
      If Results.RES.SecondaryShear(cl1, LC) > GovEpsSteel Then
        GovEpsSteel = Results.RES.SecondaryShear(cl1, LC)
        ' The moment sign at the governing row sets the flag: zero or positive gives True.
        If Results.RES.Moment(cl1, LC) >= 0 Then
          McrackedGreaterThanMcr = 1
        Else
          McrackedGreaterThanMcr = 0
        End If


        LoadIndex = cl1
      End If
    Next
    ' Example: SecondaryShear values 0.4, 0.9 and 0.7 in rows 0 to 2 give GovEpsSteel 0.9 and
    ' LoadIndex 1, so the diaphragm is chosen by SlabIndex(1). _UseGFRP starts False and is stored
    ' below with whatever value it holds after this call.
    [DEclare] = DeepExCode.CrackWidth(DeepExCode, Wall.Diaphragm(Results.RES.SlabIndex(LoadIndex)), IsLongitudinalRebar, McrackedGreaterThanMcr, GovEpsSteel, DDBD, IsHalf, ShortTerm, _UseGFRP, Summary, BYR_Short)
    ' LevelIsFixed marks LC as checked, and the summary table shows wall results only for stages
    ' where it is set. LevelMoment, LevelShearDemand and LevelPressure are read back there as the
    ' moment-sign flag, the GFRP flag and the crack width.
    Results.RES.LevelIsFixed(LC) = True
    Results.RES.LevelMoment(LC) = McrackedGreaterThanMcr
    Results.RES.LevelShearDemand(LC) = _UseGFRP
    Results.RES.LevelPressure(LC) = [DEclare]
  End Sub

  ''' <summary>
  ''' Uses the same row selection as ExamineCrackWidthsWall, applied to a wall element's
  ''' ResultMatrixI and MomentI. The check always uses Wall.Diaphragm(0). IsSelected, Heights,
  ''' NodalRatesT and Levels at index LC take the roles LevelIsFixed, LevelMoment, LevelShearDemand
  ''' and LevelPressure have in the wall routine.
  ''' </summary>
  Public Shared Sub ExamineCrackWidthsWallElement(ByRef WallElementGroup As BeamDrawing.WallElement,
                                           ByRef LC As Integer,
                                           ByRef LoadResults As ConcreteCodeDefaults.ConcreteCode,
                                           ByRef ShortTerm As String,
                                           ByRef DDBD As ProjectInfoHelper.ProjectInfo2,
                                           ByRef IsHalf As Boolean,
                                           ByRef Summary As SummaryTableBuilder.DesignSection,
                                           ByRef Wall As WallDesign.Wall,
                                           ByRef BYR_Long As MaterialRoutines.Material(),
                                           ByRef BYR_Short As MaterialRoutines.Material())

    Dim IsLongitudinalRebar As Boolean

    Select Case Wall.WallType
      Case 0, 2, 3
        IsLongitudinalRebar = 1
      Case 4
        IsLongitudinalRebar = 0

    End Select
    Dim McrackedGreaterThanMcr As Boolean = False
    Dim cl1 As Integer
    Dim c1 As Integer = WallElementGroup.ResultMatrixI.GetUpperBound(0)
    Dim GovEpsSteel As Double
    Dim [DEclare] As Double, _UseGFRP As Boolean
    For cl1 = 0 To c1
      If WallElementGroup.ResultMatrixI(cl1, LC) > GovEpsSteel Then
        GovEpsSteel = WallElementGroup.ResultMatrixI(cl1, LC)
        If WallElementGroup.MomentI(cl1, LC) >= 0 Then
          McrackedGreaterThanMcr = 1
        Else
          McrackedGreaterThanMcr = 0
        End If

      End If
    Next
    [DEclare] = LoadResults.CrackWidth(LoadResults, Wall.Diaphragm(0), IsLongitudinalRebar, McrackedGreaterThanMcr, GovEpsSteel, DDBD, IsHalf, ShortTerm, _UseGFRP, Summary, BYR_Short)

    WallElementGroup.IsSelected(LC) = True
    WallElementGroup.Heights(LC) = McrackedGreaterThanMcr
    WallElementGroup.NodalRatesT(LC) = _UseGFRP
    WallElementGroup.Levels(LC) = [DEclare]
  End Sub
  ''' <summary>
  ''' Fills SummaryTable with one column per stage. Slot 0 holds the stage name, 1 the checked flag,
  ''' 2 the rounded MaxSecondaryShear, 3 the reinforcement material, 15 the rounded crack width, 16
  ''' the allowed width and 17 the moment-sign flag; slots 4 to 14 are never written here. Labels
  ''' are French when UnitConversions.StageCount is 1 and English otherwise.
  ''' </summary>
  Public Shared Sub GenerateSummaryTable_CrackWidths(ByRef Results As WallAnalysis.WallSolver,
                                                                   ByRef Summary As SummaryTableBuilder.DesignSection,
                                                                   ByRef SummaryTable As String(,),
                                                                   ByRef IncludeExternalWall As Boolean,
                                                                   ByRef Counter As Integer,
                                                                   ByRef IncludeText As Boolean)
    Dim cl1, cl2, Rw As Integer
    Dim UB = Results.RES.LevelIsFixed.GetUpperBound(0)
    Dim LocEx As Integer = 0
    ' An external-wall column shifts every stage one place right, and column 0 then holds blanks.
    ' Example: UB 2 with IncludeExternalWall gives an 18 by 4 table, and stage 0 lands in column
    ' 1.
    If IncludeExternalWall Then LocEx = 1

    ReDim SummaryTable(17, UB + LocEx)
    Dim AW_L As Double, AW_S As Double
    Dim UseGFRP As String
    Dim hasInput As Boolean = 0
    If IncludeExternalWall Then
      SummaryTable(0, 0) = ""
      SummaryTable(1, 0) = ""
      SummaryTable(3, 0) = ""
      SummaryTable(2, 0) = ""
      SummaryTable(15, 0) = ""
      SummaryTable(16, 0) = ""
      SummaryTable(17, 0) = ""

    End If
    Dim NewText As String
    Dim hasElementInput As Boolean
    For cl1 = 0 To UB
      ' Both flags reset per stage, so a stage with no results of its own cannot inherit the
      ' previous stage's values.
      hasInput = 0
      hasElementInput = 0
      Rw = cl1 + LocEx

      SummaryTable(0, Rw) = Summary.Walls(0).Stages(cl1).Name
      ' Inactive stages get only their name; all result slots are blanked.
      If Summary.BaseWallIsActive(0, Rw) = 0 Then
        Rw = cl1 + LocEx
        SummaryTable(1, Rw) = ""
        SummaryTable(3, Rw) = ""
        SummaryTable(2, Rw) = ""
        SummaryTable(15, Rw) = ""
        SummaryTable(16, Rw) = ""
        SummaryTable(17, Rw) = ""

      Else


        ' A stage the crack check never reached (LevelIsFixed False) is blanked, but anchors below
        ' can still fill it.
        If Results.RES.LevelIsFixed(cl1) = 0 Then
          SummaryTable(1, Rw) = ""
          SummaryTable(3, Rw) = ""
          SummaryTable(2, Rw) = ""
          SummaryTable(15, Rw) = ""
          SummaryTable(16, Rw) = ""
          SummaryTable(17, Rw) = ""

        Else
          If UnitConversions.StageCount = 1 Then
            SummaryTable(1, Rw) = "Oui"
          Else

            SummaryTable(1, Rw) = "Yes"

          End If
          If UnitConversions.StageCount = 1 Then
            If Results.RES.LevelShearDemand(cl1) = True Then
              SummaryTable(3, Rw) = "PRFV*"
            Else
              SummaryTable(3, Rw) = "Acier"

            End If


          Else
            If Results.RES.LevelShearDemand(cl1) = True Then
              SummaryTable(3, Rw) = "GFRP*"
            Else
              SummaryTable(3, Rw) = "Steel"

            End If


          End If
          ' Values are rounded to two decimals and stored as strings through implicit conversion.
          SummaryTable(2, Rw) = System.Math.Round(Results.RES.MaxSecondaryShear(cl1), 2)
          SummaryTable(15, Rw) = System.Math.Round(Results.RES.LevelPressure(cl1), 2)
          ' The allowed width is the long-term or short-term limit, chosen by the stage's
          ' UseLongTermConditions setting.
          If Not Summary.Walls(0).Stages(cl1).UseLongTermConditions Then
            SummaryTable(16, Rw) = Summary.Crack_AllowWidth_ShortTerm
          Else
            SummaryTable(16, Rw) = Summary.Crack_AllowWidth_LongTerm

          End If
          If UnitConversions.StageCount = 1 Then
            If Results.RES.LevelMoment(cl1) = True Then
              SummaryTable(17, Rw) = "Oui"
            Else
              SummaryTable(17, Rw) = "Non"

            End If


          Else
            If Results.RES.LevelMoment(cl1) = True Then
              SummaryTable(17, Rw) = "Yes"
            Else
              SummaryTable(17, Rw) = "No"

            End If

          End If
          hasInput = 1
        End If

        'If there are elements, get the max AW demand and update the overall capacity of the system: Slab plus elements 
        If IncludeText Then
          ' Merges in anchors whose WallIndex equals Counter. The largest anchor crack width above
          ' the wall's own replaces it, and any anchor with NodalRatesT False forces the material
          ' to steel. Any exception here is caught and ignored, so the slots stay as already
          ' written.
          Try
            ' Starting at -1 means any anchor value of zero or more wins when the wall has no
            ' result of its own for this stage.
            AW_L = -1
            AW_S = -1
            ' UseGFRP is a String, so it holds "True" or "False" and converts back to Boolean in
            ' the If tests below.
            UseGFRP = True
            If Summary.Anchors.Count = 0 Then
            Else
              If hasInput Then
                AW_L = Results.RES.LevelPressure(cl1)
                AW_S = Results.RES.MaxSecondaryShear(cl1)
                UseGFRP = Results.RES.LevelShearDemand(cl1)


              End If
              Dim c3 As Integer = Summary.Anchors.Count - 1
              For cl2 = 0 To c3
                If Summary.Anchors(cl2).WallIndex = Counter Then
                  'Grab steel or GFRP, as appropriate
                  If Summary.Anchors(cl2).IsActive(cl1) And Summary.Anchors(cl2).ActiveFlags(cl1) Then
                    ' Example: a wall crack width of 0.25 and anchor Levels of 0.30 make AW_L
                    ' 0.30, and that anchor's Heights flag supplies the slot 17 text.
                    If Summary.Anchors(cl2).Levels(cl1) > AW_L Then
                      AW_L = Summary.Anchors(cl2).Levels(cl1)
                      AW_S = System.Math.Max(AW_S, Summary.Anchors(cl2).NodalLimitsL(cl1))


                      If UnitConversions.StageCount = 1 Then
                        If Summary.Anchors(cl2).Heights(cl1) = True Then
                          NewText = "Oui"
                        Else
                          NewText = "Non"

                        End If


                      Else
                        If Summary.Anchors(cl2).Heights(cl1) = True Then
                          NewText = "Yes"
                        Else
                          NewText = "No"

                        End If

                      End If

                      hasElementInput = 1
                    End If
                    ' A steel result from any active anchor makes the whole stage steel and still
                    ' raises both maxima.
                    If Summary.Anchors(cl2).NodalRatesT(cl1) = False Then
                      UseGFRP = False

                      AW_L = System.Math.Max(AW_L, Summary.Anchors(cl2).Levels(cl1))
                      AW_S = System.Math.Max(AW_S, Summary.Anchors(cl2).NodalLimitsL(cl1))
                      hasElementInput = 1
                    End If
                  End If
                End If
              Next
              ' Slots 1, 2, 3, 15 and 17 are overwritten only when at least one anchor
              ' contributed; slot 16 stays as set above.
              If hasElementInput Then

                If UnitConversions.StageCount = 1 Then
                  SummaryTable(1, Rw) = "Oui"
                Else
                  SummaryTable(1, Rw) = "Yes"
                End If

                If UnitConversions.StageCount = 1 Then
                  If UseGFRP Then
                    SummaryTable(3, Rw) = "PRFV*"
                  Else
                    SummaryTable(3, Rw) = "Acier"

                  End If


                Else
                  If UseGFRP Then
                    SummaryTable(3, Rw) = "GFRP*"
                  Else
                    SummaryTable(3, Rw) = "Steel"

                  End If


                End If

                SummaryTable(2, Rw) = System.Math.Round(AW_S, 2)
                SummaryTable(15, Rw) = System.Math.Round(AW_L, 2)
                SummaryTable(17, Rw) = NewText
              End If

            End If
          Catch ex As Exception

          End Try


        End If

      End If
    Next

  End Sub

  ''' <summary>
  ''' Checks the first diaphragm's vertical shear spacing against a code maximum and a
  ''' diameter-based minimum, and its bar diameter against the code's minimum size. The limits and
  ''' pass flags are written to the WallSection. For GFRP walls both spacing limits come from
  ''' CodeSettings instead.
  ''' </summary>
  Public Shared Sub ExamineWallShearSpacing(ByRef Wall As WallDesign.Wall, ByRef DDBD As ProjectInfoHelper.ProjectInfo2, ByRef IsHalf As Boolean, ByRef DeepExcode As ConcreteCodeDefaults.ConcreteCode, ByRef Results As WallAnalysis3.WallSection)
    Wall.Diaphragm(0).UseGFRP = Wall.UseGFRP
    ' The minimum spacing is the shear bar diameter times the factor returned by
    ' BinaryResources.GetDouble(15).
    Dim UpperLimitShearRebarSpacing As Double = (Wall.Diaphragm(0).ShearRebar.Diameter * BinaryResources.GetDouble(15))
    Dim IsWallUtilizingAwf As Boolean = 1
    ' Wall types 15 and 18 request the maximum spacing with the Awf flag cleared.
    If Wall.WallType = 15 Or Wall.WallType = 18 Then
      IsWallUtilizingAwf = 0
    End If
    Dim MaxSpacing As Double = DeepExcode.ReturnMaxSpacing(DeepExcode.Index, Wall.Diaphragm(0), IsHalf, DDBD, IsWallUtilizingAwf, DeepExcode)
    Dim MinimumSpacing As Double = UpperLimitShearRebarSpacing

    If Wall.UseGFRP Then
      MinimumSpacing = CodeSettings.CodeSetting.MinShearReinSpacing(Wall.Diaphragm(0), DDBD)
      MaxSpacing = CodeSettings.CodeSetting.MaxShearReinfSpacing(Wall.Diaphragm(0), DDBD)

    End If

    ' CouplingLimit holds the maximum spacing and MomentLimit the minimum.
    Results.CouplingLimit = MaxSpacing
    Results.MomentLimit = MinimumSpacing

    ' The double negations reduce to MinimumSpacing <= spacing <= MaxSpacing, with both ends
    ' inclusive. Example: limits of 120 and 300 pass a spacing of 300 and fail 310.
    If ((Not (Wall.Diaphragm(0).ShearSpacingVertical <= MaxSpacing)) = False) And ((Not (Wall.Diaphragm(0).ShearSpacingVertical >= MinimumSpacing)) = False) Then
      Results.IncludeFrames = True
    Else
      Results.IncludeFrames = False
    End If
    Results.UseSlabs = True
    ' FrameLimit holds the minimum shear bar size, and ConsiderTorsion is set when the diameter
    ' reaches it.
    Results.FrameLimit = DeepExcode.ExamineMinShearRsize(DeepExcode.Index, Wall.Diaphragm(0), IsHalf, DDBD)

    If Wall.Diaphragm(0).ShearRebar.Diameter >= Results.FrameLimit Then
      Results.ConsiderTorsion = True
    Else
      Results.ConsiderTorsion = False
    End If


  End Sub


  ''' <summary>
  ''' Per-slab version called by ExamineWallShearSpacingMultipleSlabs. Results return through the
  ''' ByRef arguments instead of a results object, and no GFRP override is applied.
  ''' </summary>
  Public Shared Sub ExamineWallShearSpacing(ByRef Wall As WallDesign.Wall, ByRef DDBD As ProjectInfoHelper.ProjectInfo2, ByRef IsHalf As Boolean, ByRef SlabIndex As Integer, ByRef MaxSpacing As Double, ByRef MinimumSpacing As Double,
                                            ByRef ListOfBooleanParamsSs As Boolean, ByRef ListOfBooleanParamsSv As Boolean,
                                             ByRef MinRv As Double, ByRef MaxRv As Double, ByRef DeepExCode As ConcreteCodeDefaults.ConcreteCode, ByRef Results As WallAnalysis.WallSolver)

    ' The minimum spacing uses the bar diameter of Diaphragm(0), while the maximum spacing and the
    ' checks use Diaphragm(SlabIndex).
    Dim UpperLimitShearRebarSpacing As Double = (Wall.Diaphragm(0).ShearRebar.Diameter * BinaryResources.GetDouble(15))
    Dim IsWallUtilizingAwf As Boolean = 1

    If Wall.WallType = 15 Or Wall.WallType = 18 Then
      IsWallUtilizingAwf = 0
    End If

    Dim Max_Spacing As Double = DeepExCode.ReturnMaxSpacing(DeepExCode.Index, Wall.Diaphragm(SlabIndex), IsHalf, DDBD, IsWallUtilizingAwf, DeepExCode)
    MaxSpacing = Max_Spacing
    MinimumSpacing = UpperLimitShearRebarSpacing

    If ((Not (Wall.Diaphragm(SlabIndex).ShearSpacingVertical <= MaxSpacing)) = False) And ((Not (Wall.Diaphragm(SlabIndex).ShearSpacingVertical >= MinimumSpacing)) = False) Then
      ListOfBooleanParamsSs = True
    Else
      ListOfBooleanParamsSs = False
    End If

    ' This flag is always True, so the caller can tell which slabs were examined.
    ListOfBooleanParamsSv = True
    MinRv = DeepExCode.ExamineMinShearRsize(DeepExCode.Index, Wall.Diaphragm(SlabIndex), IsHalf, DDBD)
    If Wall.Diaphragm(SlabIndex).ShearRebar.Diameter >= MinRv Then
      ' MaxRv is a Double, so the result is stored as -1 for pass and 0 for fail; the Boolean
      ' argument passed by the caller converts back to True or False.
      MaxRv = True
    Else
      MaxRv = False
    End If

  End Sub
  ''' <summary>
  ''' Runs the same spacing and bar-size checks for each wall element whose IsActive, Status and
  ''' BcEEBC entries are all True. Each check uses the wall chosen by the element's WallProperty
  ''' index and that wall's Diaphragm(0). Results go to Capacities, NodalValuesW, HasBraces,
  ''' EndStress and IsCracked at the element's index.
  ''' </summary>
  Public Shared Sub ExamineWallShearSpacing(ByRef WallElementGroup As BeamDrawing.WallElement, ByRef DDBD As ProjectInfoHelper.ProjectInfo2, ByRef IsHalf As Boolean, ByRef Status As Boolean(), ByRef Walls As WallDesign.Wall(), ByRef BcEEBC As Boolean(), ByRef DeepEx As ConcreteCodeDefaults.ConcreteCode)

    Dim UpperLimitShearRebarSpacing As Double
    Dim MaxSpacing As Double
    Dim IsWallUtilizingAwf As Boolean = 1
    Dim cl1, Index As Integer
    Dim cu As Integer = WallElementGroup.IsActive.GetUpperBound(0)
    For cl1 = 0 To cu
      ' IsFixed is cleared first and set only after the checks, so it marks which elements were
      ' examined on this call.
      WallElementGroup.IsFixed(cl1) = False
      If WallElementGroup.IsActive(cl1) Then
        If Status(cl1) And BcEEBC(cl1) Then
          Index = WallElementGroup.WallProperty(cl1)
          UpperLimitShearRebarSpacing = (Walls(Index).Diaphragm(0).ShearRebar.Diameter * BinaryResources.GetDouble(15))
          ' The Awf flag is set in both branches, so one element's wall type does not carry over
          ' to the next.
          If Walls(Index).WallType = 15 Or Walls(Index).WallType = 18 Then
            IsWallUtilizingAwf = 0
          Else
            IsWallUtilizingAwf = 1
          End If

          MaxSpacing = DeepEx.ReturnMaxSpacing(DeepEx.Index, Walls(Index).Diaphragm(0), IsHalf, DDBD, IsWallUtilizingAwf, DeepEx)
          WallElementGroup.Capacities(cl1) = MaxSpacing
          WallElementGroup.NodalValuesW(cl1) = UpperLimitShearRebarSpacing

          'Test the max Rv output from the Slab design method
          If ((Not (Walls(Index).Diaphragm(0).ShearSpacingVertical <= MaxSpacing)) = False) And ((Not (Walls(Index).Diaphragm(0).ShearSpacingVertical >= UpperLimitShearRebarSpacing)) = False) Then

            WallElementGroup.HasBraces(cl1) = True
          Else
            WallElementGroup.HasBraces(cl1) = False

          End If

          WallElementGroup.IsFixed(cl1) = True
          WallElementGroup.EndStress(cl1) = DeepEx.ExamineMinShearRsize(DeepEx.Index, Walls(Index).Diaphragm(0), IsHalf, DDBD)
          If Walls(Index).Diaphragm(0).ShearRebar.Diameter >= WallElementGroup.EndStress(cl1) Then
            WallElementGroup.IsCracked(cl1) = True
          Else
            WallElementGroup.IsCracked(cl1) = False

          End If
        End If
      End If
    Next
  End Sub
  ''' <summary>
  ''' Examines every diaphragm that has shear steel area and nonzero spacings, then folds the
  ''' per-slab results into one envelope on Results.RES.
  ''' </summary>
  Public Shared Sub ExamineWallShearSpacingMultipleSlabs(ByRef Wall As WallDesign.Wall, ByRef DDBD As ProjectInfoHelper.ProjectInfo2, ByRef IsHalf As Boolean, ByRef DeepEx As ConcreteCodeDefaults.ConcreteCode, ByRef Results As WallAnalysis.WallSolver)
    Dim UB As Integer = Wall.Diaphragm.GetUpperBound(0)
    Dim cl1 As Integer
    Dim MinDSpacing(UB), MaxDSpacing(UB) As Double
    Dim ListOfBooleanParamsD_1(UB), ListOfBooleanParamsDs_1(UB) As Boolean
    Dim MinRvs(UB) As Double
    Dim MaxRvs(UB) As Boolean
    Dim ListOfBooleanParamsRvs(UB) As Boolean

    For cl1 = 0 To UB
      ListOfBooleanParamsRvs(cl1) = True
      ' Slabs with no shear steel or a zero spacing are skipped, and their entries stay at their
      ' defaults of False and 0.
      If Wall.Diaphragm(cl1).ShearRebar.SteelArea <= 0 Then
        ListOfBooleanParamsRvs(cl1) = False
      Else
        If Wall.Diaphragm(cl1).ShearSpacingHorizontal = 0 Or Wall.Diaphragm(cl1).ShearSpacingVertical = 0 Then
          ListOfBooleanParamsRvs(cl1) = False
        End If
      End If

      If ListOfBooleanParamsRvs(cl1) Then
        ' By argument position, MinDSpacing receives each slab's maximum spacing and MaxDSpacing
        ' its minimum spacing. ListOfBooleanParamsD_1 gets the spacing check and
        ' ListOfBooleanParamsDs_1 the always-True examined flag.
        ExamineWallShearSpacing(Wall, DDBD, IsHalf, cl1, MinDSpacing(cl1), MaxDSpacing(cl1), ListOfBooleanParamsD_1(cl1), ListOfBooleanParamsDs_1(cl1), MinRvs(cl1), MaxRvs(cl1), DeepEx, Results)


      End If
    Next

    ' These starting values remain when no slab is examined: both pass flags True, UseSlabs False,
    ' zero lower limits, and a CouplingLimit from BinaryResources.GetDouble(320).
    Results.RES.ConsiderTorsion = True
    Results.RES.IncludeFrames = True
    Results.RES.CouplingLimit = BinaryResources.GetDouble(320)
    Results.RES.MomentLimit = 0
    Results.RES.FrameLimit = 0
    Results.RES.UseSlabs = False


    ' Builds the envelope: any failing slab clears ConsiderTorsion or IncludeFrames. CouplingLimit
    ' becomes the smallest maximum spacing, MomentLimit the largest minimum and FrameLimit the
    ' largest minimum bar size. Example: maxima of 300 and 250 with minima of 120 and 150 give 250
    ' and 150.
    For cl1 = 0 To UB
      If ListOfBooleanParamsDs_1(cl1) Then
        If Not MaxRvs(cl1) Then
          Results.RES.ConsiderTorsion = False
        End If

        Results.RES.FrameLimit = System.Math.Max(Results.RES.FrameLimit, MinRvs(cl1))
        If ListOfBooleanParamsD_1(cl1) = False Then
          Results.RES.IncludeFrames = False
        End If
        Results.RES.CouplingLimit = System.Math.Min(Results.RES.CouplingLimit, MinDSpacing(cl1))
        Results.RES.MomentLimit = System.Math.Max(Results.RES.MomentLimit, MaxDSpacing(cl1))
        Results.RES.UseSlabs = True
      End If
    Next

  End Sub

  End Class

End Module
