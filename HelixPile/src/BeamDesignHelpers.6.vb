Partial Module BeamDesignHelpers

  Partial Public Class LoadRecord

    ''' <summary>
    ''' Fills v, M and R through ByRef for load Wi over length Si according to PointLoadType. Most
    ''' cases use BinaryResources coefficients times Wi·Si. Case 6 uses SupportOffset as the lever
    ''' arm with M = -v, and case 7 halves the reaction. A type outside 0 to 7 leaves v and R as
    ''' passed in.
    ''' </summary>
    Public Sub SolvePointLoads(ByVal Wi As Double, ByVal Si As Double, ByVal PointLoadType As Integer, ByRef v As Double, ByRef M As Double, ByRef R As Double, ByRef pc As FileUtilities.LogFile)
      Select Case PointLoadType
        Case 0
          v = BinaryResources.GetDouble(17) * Wi * Si
          M = 0
          R = Wi
          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          ' The log shows M already multiplied by the factor applied after the Select.
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)

        Case 1
          v = BinaryResources.GetDouble(17) * Wi * Si
          M = 0
          R = BinaryResources.GetDouble(17) * Wi
          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 2
          v = BinaryResources.GetDouble(17) * Wi * Si
          M = Wi * Si
          R = Wi
          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 3
          v = BinaryResources.GetDouble(838) * Wi * Si
          M = BinaryResources.GetDouble(17) * Wi * Si
          R = Wi
          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 4
          v = BinaryResources.GetDouble(82) * Wi * Si
          M = BinaryResources.GetDouble(17) * Wi * Si
          R = Wi

          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 5
          v = BinaryResources.GetDouble(839) * Wi * Si
          M = BinaryResources.GetDouble(17) * Wi * Si
          R = Wi

          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 6
          ' The result does not depend on Si; only the support offset and the load matter.
          v = Wi * SupportOffset
          M = -v
          R = Wi


          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
        Case 7
          v = BinaryResources.GetDouble(1) * Wi * Si
          M = 0
          R = Wi / 2

          If pc IsNot Nothing Then pc.WriteMSG("Shear     = " & v)
          If pc IsNot Nothing Then pc.WriteMSG("Midspan Moment = " & M * BinaryResources.GetDouble(3))
          If pc IsNot Nothing Then pc.WriteMSG("Reaction     = " & R)
      End Select
      ' Runs for every type, so M always leaves in the scaled form, including the unchanged M of
      ' an unmatched type.
      M = M * BinaryResources.GetDouble(3)
    End Sub

    ''' <summary>
    ''' Starts from the support spacing. TypeUnbracedY 1 switches to the wall spacing and 2 to the
    ''' user value LuserY. Any other value keeps the support spacing.
    ''' </summary>
    Public Function SetMyUnbracedLy(ByRef Wall As SummaryTableBuilder.DesignSection) As Double
      SetMyUnbracedLy = Wall.Supports2(Supportindex).Spacing
      Select Case TypeUnbracedY
        Case 0
          SetMyUnbracedLy = Wall.Supports2(Supportindex).Spacing
        Case 1
          SetMyUnbracedLy = Wall.Walls(Wallindex).MyWall.WallSpacing()
        Case 2
          SetMyUnbracedLy = LuserY
      End Select
    End Function

    ''' <summary>
    ''' Picks the weight source by WalerSectionType: the Beams entry, the Connectors2 entry through
    ''' the jack-beam overload, or the Bearings entry's own weight. Any other type returns the
    ''' Double default 0.
    ''' </summary>
    Public Function SetDeadLoad(ByRef CurProject As ProjectInfoHelper.ProjectInfo2, ByRef Beams As List(Of WaleSectionModule.WaleSection), ByRef Mycivil4 As CountryLookup.ProjectModel) As Double
      Select Case WalerSectionType
        Case 0
          Return SetDeadLoadBase(CurProject, Beams(Index), Mycivil4)
        Case 1
          Return SetDeadLoadBase(CurProject, Mycivil4.Connectors2(Index))
        Case 2
          Return Mycivil4.Bearings(Index).GetWeight(Mycivil4.StructuralMaterials, Mycivil4.GeneralInfo)
      End Select
    End Function

    ''' <summary>
    ''' Type 1 weight is area × unit weight × Span², also stored back into SL.Weight. Type 0 uses
    ''' BM.W shared over the beam count. The weight is then multiplied by Radius; other types give
    ''' 0. Example: Type 0 with BM.W 40, two beams, BM.Type not equal to the resource value and
    ''' Radius 1.5 gives 40 / 2 × 1.5 = 30.
    ''' </summary>
    Public Function SetDeadLoadBase(ByRef CurProject As ProjectInfoHelper.ProjectInfo2, ByRef Beam As WaleSectionModule.WaleSection, ByRef Mycivil4 As CountryLookup.ProjectModel) As Double

      Dim nBeams As Double = 1
      Dim W As Double = 0
      Select Case Beam.Type
        Case 1
          W = Beam.SL.Area * Mycivil4.Concrete(Beam.ConcMatIndex).UnitWeight * CurProject.Span ^ 2
          Beam.SL.Weight = W
        Case 0
          If Beam.Type = 0 Then
            If Beam.BM.Type <> BinaryResources.GetInt(2) Then
              If Beam.UseMultipleBeams = True Then nBeams = Beam.nBeams
            ElseIf Beam.UseMultipleBeams = True Then
              nBeams = Math.Min(Beam.nBeams, 3)
              nBeams = nBeams * BinaryResources.GetDouble(17)
            End If
          End If
          W = Beam.BM.W
      End Select

      W = W / nBeams
      W = W * CurProject.Radius
      SetDeadLoadBase = W
    End Function
    ''' <summary>
    ''' The jack-beam weight is PrimaryBeam.W divided by the beam count when UseMultipleBeams is
    ''' set, then multiplied by Radius.
    ''' </summary>
    Public Function SetDeadLoadBase(ByRef CurProject As ProjectInfoHelper.ProjectInfo2, ByRef Beam As BeamJackModule.JackBeam) As Double


      Dim nBeams As Double = 1
      Dim W As Double
      If Beam.UseMultipleBeams = True Then nBeams = Beam.nBeams

      W = Beam.PrimaryBeam.W
      W = W / nBeams
      W = W * CurProject.Radius
      SetDeadLoadBase = W

    End Function
    ''' <summary>
    ''' Ntype 0 gives no axial load, and 1 gives a percentage of the support force for the stage
    ''' (for example, 200 at Npercent 25 gives 50). Ntype 2 gives the fixed Nuser, and any other
    ''' value gives 0.
    ''' </summary>
    Public Function SetAxialLoad(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer) As Double
      Select Case Ntype
        Case 0
          SetAxialLoad = 0
        Case 1
          SetAxialLoad = designSection.Supports2(Supportindex).AxialForces(StageIndex) * Npercent / 100
        Case 2
          Return Nuser
      End Select
    End Function


    ''' <summary>
    ''' Copies the per-stage load factors into AxialValues, which must be at least as long, and
    ''' flags stages whose first-wall stage has im = 1. It then dispatches to the steel, concrete or
    ''' timber check by WalerSectionType. From SolveWaleBeams, the factors are the per-stage wall
    ''' factors.
    ''' </summary>
    Public Sub CalculateCapacity(ByRef CheckType As Integer, ByRef index As Integer, ByRef loadgroup As SteelCodes.SteelCode, ByRef MyConc As ConcreteCodeDefaults.ConcreteCode, ByRef MyConcSect As MaterialRoutines.Material(), ByRef Mysteel As MaterialRoutines.Material(), ByRef MyConcSectCalc As MaterialRoutines.Material(), ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadFactors As Double(), ByRef beams As List(Of WaleSectionModule.WaleSection), ByRef Mycivil4 As CountryLookup.ProjectModel)
      Dim fgFactore As String
      Dim fiFactore As String
      Dim msg As String
      Dim IsPureTension As Boolean
      Dim StageFlags = New Boolean(designSection.GetNumberOfStages()) {}
      For i = 0 To LoadFactors.GetUpperBound(0)
        'Set load factor
        Me.AxialValues(i) = LoadFactors(i)
        If designSection.Walls(0).Stages(i).im = 1 Then
          StageFlags(i) = True
        End If
      Next
      Select Case Me.WalerSectionType
        Case 1
          Call Me.CalculateSteelCap(Mycivil4.Connectors2(Me.Index), msg, loadgroup, Mysteel, UnitSystem, LoadFactors, fgFactore, fiFactore, IsPureTension)
        Case 0
          ' For steel sections, IsPureTension is set only for a channel used as multiple beams
          ' with exactly three beams.
          If beams(Me.Index).Type = 0 Then
            If beams(Me.Index).Type = 0 Then
              If beams(Me.Index).IsChannel = True And beams(Me.Index).UseMultipleBeams = True Then
                If beams(Me.Index).nBeams = 3 Then
                  IsPureTension = True
                End If
              End If
            End If
            Call Me.CalculateSteelCap(Mycivil4.DesignLoads(Me.Index), msg, loadgroup, Mysteel, UnitSystem, LoadFactors, fgFactore, fiFactore, IsPureTension, Mycivil4)
          ElseIf beams(Me.Index).Type = 1 Then
            fgFactore = StressCheckHelpers.DisplayName
            If UnitConversions.ShowRevision = True Then fgFactore = StressCheckHelpers.DisplayName
            Call Me.CalculateConcreteCap(beams(Me.Index), msg, MyConc, MyConcSect, MyConcSectCalc, UnitSystem, LoadFactors, designSection, fgFactore, fiFactore)
          End If
        Case 2
          ' The timber check uses the code selected by ConcCodeUlt and receives the stage flags
          ' built above.
          Call Me.CalculateTimberCap(Mycivil4.Bearings(Me.Index), msg, TimberDesignModule.TimberDesignCodes(designSection.ConcCodeUlt), Mycivil4.StructuralMaterials, UnitSystem, LoadFactors, StageFlags)
      End Select

    End Sub
    ''' <summary>
    ''' Builds a block of three load-case slots per stage and fills the first two. The first uses
    ''' MomentX and MomentY with the record's lengths; the second uses LeftWallLoad and Curvatures
    ''' with a fixed resource length. All loads are per beam. Every slot is checked, then for each
    ''' active stage the worse result is kept and scaled back to the whole group.
    ''' </summary>
    Public Sub CalculateSteelCap(ByRef MySection As WaleSectionModule.WaleSection, ByRef msg As String, ByRef mLoadGroup As SteelCodes.SteelCode, ByRef MatMain() As MaterialRoutines.Material, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2,
            ByRef LoadFactors As Double(), ByVal fgFactore As String, ByVal fiFactore As String, ByRef IsPureTension As Boolean, ByRef Mycivil4 As CountryLookup.ProjectModel)
      ' nBeams is replaced only when UseMultipleBeams is set, and at least 1 is kept; otherwise
      ' the earlier value stays.
      If MySection.UseMultipleBeams = True Then nBeams = Math.Max(MySection.nBeams, 1)
      Dim BeamCount As Integer = nBeams
      Const NumberOfLoadCasesPerBeam As Integer = 3
      Dim TotalActive = IsActive.GetUpperBound(0)
      ' Example: an IsActive upper bound of 4 gives 5 stages and 15 slots, with an upper bound of
      ' 14; stage 2 uses slots 6 and 7.
      Dim TotalLoadCases = NumberOfLoadCasesPerBeam * (TotalActive + 1) - 1
      Dim Section = New SteelBeamXml.SteelBeamSection(TotalLoadCases) {}
      Dim ResultHelper = New SteelBeamXml.BeamCheckData(TotalLoadCases) {}
      Dim LoadCase_Index = New Integer(TotalLoadCases) {}
      Dim LoadCase_IndexDesign = New Integer(TotalLoadCases) {}
      Dim LoadCase_Name = New String(TotalLoadCases) {}
      Dim LoadCaseLoad As BeamLoadFunctions.BeamLoad() = New BeamLoadFunctions.BeamLoad(TotalLoadCases) {}
      Dim Results = New FormulaFormatting.FractionBuilder(TotalLoadCases) {}
      Dim AnalysisMessage As String
      Dim i As Integer


      For i = 0 To TotalActive
        Dim Thisi = i * 3
        Section(Thisi) = MySection.BM
        Section(Thisi).E = Mycivil4.Steel(MySection.SteelMatIndex).ElasticModulus
        Section(Thisi).Fy = Mycivil4.Steel(MySection.SteelMatIndex).Stresses(0)

        LoadCase_Name(Thisi) = "Major Bending Single i-" & i
        LoadCase_Index(Thisi) = MySection.SteelMatIndex
        LoadCase_IndexDesign(Thisi) = Thisi
        ' For a service check without a limit, this writes 1 into the caller's array, so later
        ' reads in this method and by the caller see 1.
        If mLoadGroup.IsService = True And mLoadGroup.HasLimit = 0 Then
          LoadFactors(i) = 1
        End If
        ' Loads are per beam. Example: MomentX 120, factor 1.5 and 2 beams give 120 × 1.5 / 2 =
        ' 90.
        LoadCaseLoad(Thisi).MomentX = LoadFactors(i) * MomentX(i) / BeamCount
        LoadCaseLoad(Thisi).MomentY = LoadFactors(i) * MomentY(i) / BeamCount
        LoadCaseLoad(Thisi).AxialForce = LoadFactors(i) * AxialForce(i) / BeamCount
        LoadCaseLoad(Thisi).ShearX = LoadFactors(i) * NormalForces(i) / BeamCount
        LoadCaseLoad(Thisi).ShearY = LoadFactors(i) * Me.Bearings(i) / BeamCount
        ResultHelper(Thisi).Ltotal = Me.Ltotal
        ResultHelper(Thisi).Ly = Me.LunbracedY
        ResultHelper(Thisi).Lx = Me.LoadX
        ResultHelper(Thisi).Lb = Me.LunbracedY
        ResultHelper(Thisi).Kx = 1
        ResultHelper(Thisi).Ky = 1
        ResultHelper(Thisi).IsSwayFrame = False
        ResultHelper(Thisi).GoverningClause = mLoadGroup.Index
        ResultHelper(Thisi).CheckCode = MySection.SteelMatIndex
        ResultHelper(Thisi).IsBraced = False
        ResultHelper(Thisi).AppliedLoad = 0
        ResultHelper(Thisi).PhiFactor = 0
        ResultHelper(Thisi).Eccentricity = 1
        ResultHelper(Thisi).FlexuralCapacity = 1
        ResultHelper(Thisi).ShearCapacity = 1
        Section(Thisi).DES = "Deck Span " & Thisi
        Section(Thisi).Name = Section(i).DES
        Section(Thisi).Section = Section(i).Name
        Results(Thisi) = New FormulaFormatting.FractionBuilder


        Thisi += 1
        Section(Thisi) = MySection.BM
        Section(Thisi).E = Mycivil4.Steel(MySection.SteelMatIndex).ElasticModulus
        Section(Thisi).Fy = Mycivil4.Steel(MySection.SteelMatIndex).Stresses(0)

        LoadCase_Index(Thisi) = MySection.SteelMatIndex
        LoadCase_Name(Thisi) = "Major Bending Double i-" & i
        LoadCase_IndexDesign(Thisi) = Thisi
        LoadCaseLoad(Thisi).MomentX = LoadFactors(i) * Me.LeftWallLoad(i) / BeamCount
        LoadCaseLoad(Thisi).MomentY = LoadFactors(i) * Me.Curvatures(i) / BeamCount
        LoadCaseLoad(Thisi).AxialForce = LoadFactors(i) * AxialForce(i) / BeamCount
        LoadCaseLoad(Thisi).ShearX = LoadFactors(i) * NormalForces(i) / BeamCount
        LoadCaseLoad(Thisi).ShearY = LoadFactors(i) * Me.Bearings(i) / BeamCount
        ' The second case uses one resource constant for every length, not the record's own
        ' lengths.
        ResultHelper(Thisi).Ltotal = BinaryResources.GetDouble(17)
        ResultHelper(Thisi).Ly = BinaryResources.GetDouble(17)
        ResultHelper(Thisi).Lx = BinaryResources.GetDouble(17)
        ResultHelper(Thisi).Lb = BinaryResources.GetDouble(17)
        ResultHelper(Thisi).Kx = 1
        ResultHelper(Thisi).Ky = 1
        ResultHelper(Thisi).IsSwayFrame = False
        ResultHelper(Thisi).GoverningClause = mLoadGroup.Index
        ResultHelper(Thisi).CheckCode = MySection.SteelMatIndex
        ResultHelper(Thisi).IsBraced = False
        ResultHelper(Thisi).AppliedLoad = 0
        ResultHelper(Thisi).PhiFactor = 0
        ResultHelper(Thisi).Eccentricity = 1
        ResultHelper(Thisi).FlexuralCapacity = 1
        ResultHelper(Thisi).ShearCapacity = 1
        Section(Thisi).DES = "Deck Span " & Thisi
        Section(Thisi).Name = Section(i).DES
        Section(Thisi).Section = Section(i).Name
        Results(Thisi) = New FormulaFormatting.FractionBuilder

      Next
      Dim Analyser = New SteelDesignChecks.BeamChecker
      For i = 0 To Section.GetUpperBound(0)
        ' Each slot is analysed on its own, and the outputs are read back from ResultHelper
        ' afterwards.
        Call Analyser.Analyze_SteelBeamComb(Section(i), LoadCaseLoad(i), ResultHelper(i), AnalysisMessage, mLoadGroup, UnitSystem.UnitSystem, LoadCase_Index(i), IsPureTension, Results(i), UnitSystem, Nothing)
      Next

      For i = 0 To TotalActive
        If IsActive(i) = True Then
          Dim Mylf = LoadFactors(i)
          If mLoadGroup.IsService = True And mLoadGroup.HasLimit = 0 Then
            Mylf = 1
          End If
          Dim ia As Integer = i * 3
          Dim ib As Integer = ia + 1
          Dim SelectIndex As Integer
          ' The slot with the larger StressCheck governs, with ties going to the first slot. Shear
          ' is chosen separately, so the two may come from different slots.
          If ResultHelper(ia).StressCheck >= ResultHelper(ib).StressCheck Then
            SelectIndex = ia
          Else
            SelectIndex = ib
          End If
          StressCheck(i) = ResultHelper(SelectIndex).StressCheck
          ' Per-beam results are turned back into group values. Example: Pa 300, 2 beams and a
          ' factor of 1.5 give 300 × 2 / 1.5 = 400.
          Me.AxialCapacity(i) = ResultHelper(SelectIndex).Pa * nBeams / Mylf
          Me.Curvature(i) = ResultHelper(SelectIndex).SlendernessRatio * nBeams / Mylf
          Me.BottomLoad(i) = ResultHelper(SelectIndex).TorsionalDemand * nBeams / Mylf
          Me.Load(i) = ResultHelper(SelectIndex).Utilization * nBeams / Mylf
          Me.Radius(i) = ResultHelper(SelectIndex).Deflection * nBeams / Mylf
          ' StressCheckM takes the larger of |MomentX / Curvature| and |MomentY / BottomLoad|. A
          ' zero divisor leaves its term at 100. Example: 50 / 200 = 0.25 and 0 / 10 = 0 give
          ' 0.25.
          Dim D52 As Double = 100
          Dim E52 As Double = 100
          If Me.Curvature(i) <> 0 Then D52 = Math.Abs(MomentX(i) / Me.Curvature(i))
          If Me.BottomLoad(i) <> 0 Then E52 = Math.Abs(MomentY(i) / Me.BottomLoad(i))
          StressCheckM(i) = Math.Max(D52, E52)
          If ResultHelper(ia).StressCheckV >= ResultHelper(ib).StressCheckV Then
            SelectIndex = ia
          Else
            SelectIndex = ib
          End If
          StressCheckV(i) = ResultHelper(SelectIndex).StressCheckV
        Else
          ' Inactive stages get zero checks, so they never govern.
          StressCheck(i) = 0.0
          StressCheckM(i) = 0.0
          StressCheckV(i) = 0.0
        End If
      Next
    End Sub
  End Class

End Module
