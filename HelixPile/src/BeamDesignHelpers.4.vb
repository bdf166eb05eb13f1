Imports System.Math

Partial Friend Module BeamDesignHelpers
    Partial Public Class LoadRecord


#Region "Delete-Insert"
        ''' <summary>
        ''' Removes stage StageNumber from the per-stage arrays by moving every later entry down one
        ''' slot and then shrinking the arrays. nStages is the highest valid stage index. After the
        ''' shift, ReDim Preserve to nStages - 1 drops the last slot. Example: with an upper bound
        ''' of 4 and StageNumber 2, entries 3 and 4 move to slots 2 and 3, and IsActive and
        ''' AxialForce end with an upper bound of 3.
        ''' </summary>
        Public Sub DeleteStage(ByRef StageNumber As Integer, ByVal InsertResults As Boolean)
            Dim nStages As Integer = Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))

            ' An upper bound of zero means a single slot, so the method returns without removing
            ' anything; a record keeps at least one stage.
            If nStages = 0 Then Exit Sub
            Dim i As Integer
            Dim j As Integer
            ' The loop runs upward so that each slot takes its successor's value before that
            ' successor is overwritten in turn.
            For i = StageNumber To nStages - 1
                Me.IsActive(i) = Me.IsActive(i + 1)
                AxialForce(i) = AxialForce(i + 1)
            Next
            ReDim Preserve Me.IsActive(nStages - 1)
            ReDim Preserve AxialForce(nStages - 1)
            ' The result arrays are shifted only when InsertResults is True. They are never
            ' ReDim'd here, so they keep their length.
            If InsertResults = False Then Exit Sub
            ' An exception while shifting, such as an index outside a shorter result array, is
            ' caught and ignored. Copies already made stay in place, and ResetResults is then
            ' skipped.
            Try
                For i = StageNumber To nStages - 1
                    j = i + 1

                    MomentX(i) = MomentX(j)
                    MomentY(i) = MomentY(j)

                    Deflection(i) = Deflection(j)
                    AxialForce3(i) = AxialForce3(j)
                    Displacement(i) = Displacement(j)
                    Inertia(i) = Inertia(j)
                    LeftWallLoad(i) = LeftWallLoad(j)
                    Curvatures(i) = Curvatures(j)
                    JointLoad(i) = JointLoad(j)
                    AxialLoad(i) = AxialLoad(j)
                    Curvature(i) = Curvature(j)
                    Moment(i) = Moment(j)
                    BottomLoad(i) = BottomLoad(j)
                    Compression(i) = Compression(j)
                    AxialCapacity(i) = AxialCapacity(j)
                    DesignRatioV(i) = DesignRatioV(j)

                    StressCheck(i) = StressCheck(j)
                    StressCheckM(i) = StressCheckM(j)
                    StressCheckV(i) = StressCheckV(j)
                Next
                ' Receives the new highest stage index, one less than before the deletion.
                ResetResults(nStages - 1)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Deletes the same stage from each record in ColWales, starting at the list index returned
        ''' by BinaryResources.GetInt(1), so the listed wales keep matching stage numbers. An empty
        ''' list returns at once.
        ''' </summary>
        Public Sub DeleteStage(ByRef StageNumber As Integer, ByVal InsertResults As Boolean, ByRef ColWales As List(Of LoadRecord))
            If ColWales.Count = 0 Then Exit Sub
            For i = BinaryResources.GetInt(1) To ColWales.Count - 1
                ColWales(i).DeleteStage(StageNumber, InsertResults)
            Next
        End Sub
        ''' <summary>
        ''' Opens a slot at StageNumber. AddStage is called first so that there is room to shift
        ''' into, and nStages is read after that call. Entries from StageNumber upward move up one
        ''' slot. Example: with an upper bound of 5 after AddStage and StageNumber 2, entry 4 goes
        ''' to 5, 3 to 4 and 2 to 3. Slot 2 keeps its old value, a copy of the stage now at 3, until
        ''' the caller overwrites it.
        ''' </summary>
        Public Sub InsertStage(ByRef StageNumber As Integer, ByVal InsertResults As Boolean)
            Me.AddStage(InsertResults)
            Dim nStages As Integer = Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))

            ' The loop runs downward; going upward would copy one value into every slot above
            ' StageNumber.
            For i = nStages To StageNumber + 1 Step -1
                Me.IsActive(i) = Me.IsActive(i - 1)
                AxialForce(i) = AxialForce(i - 1)
            Next

            ' Result arrays are shifted only on request. An exception in the loop below is
            ' swallowed, leaving the shift partly done.
            If InsertResults = False Then Exit Sub
            Try
                Dim j As Integer
                For i = nStages To StageNumber + 1 Step -1
                    j = i - 1
                    MomentX(i) = MomentX(j)
                    MomentY(i) = MomentY(j)
                    Deflection(i) = Deflection(j)
                    AxialForce3(i) = AxialForce3(j)
                    Displacement(i) = Displacement(j)
                    Inertia(i) = Inertia(j)
                    LeftWallLoad(i) = LeftWallLoad(j)
                    Curvatures(i) = Curvatures(j)
                    JointLoad(i) = JointLoad(j)
                    AxialLoad(i) = AxialLoad(j)
                    Curvature(i) = Curvature(j)
                    Moment(i) = Moment(j)
                    BottomLoad(i) = BottomLoad(j)
                    Compression(i) = Compression(j)
                    AxialCapacity(i) = AxialCapacity(j)
                    DesignRatioV(i) = DesignRatioV(j)
                    StressCheck(i) = StressCheck(j)
                    StressCheckM(i) = StressCheckM(j)
                    StressCheckV(i) = StressCheckV(j)
                Next

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Inserts the same stage into each record in ColWales, starting at the BinaryResources
        ''' index, so all listed wales stay aligned; an empty list returns at once.
        ''' </summary>
        Public Sub InsertStage(ByRef StageNumber As Integer, ByVal InsertResults As Boolean, ByRef ColWales As List(Of LoadRecord))
            If ColWales.Count = 0 Then Exit Sub
            For i = BinaryResources.GetInt(1) To ColWales.Count - 1
                ColWales(i).InsertStage(StageNumber, InsertResults)
            Next

        End Sub

#End Region

        ''' <summary>
        ''' Runs the wale analysis for one design section. Each wale is first reset to nStages. For
        ''' every stage, the code case and the wall factor are picked and each active wale's loads
        ''' are solved. Capacity checks run only after all stages are solved, because they read the
        ''' stored per-stage loads. The envelope is built last.
        ''' </summary>
        Public Sub SolveWaleBeams(ByRef ColWales As List(Of LoadRecord), ByRef x As SummaryTableBuilder.DesignSection, ByRef S2k As List(Of WaleSectionModule.WaleSection), ByRef PhaseNumber As Integer, ByRef CurrentPhaseIndex As Integer, ByRef AASTOCode As SteelCodes.SteelCode, ByRef SoilCode As ConcreteCodeDefaults.ConcreteCode, ByRef cBIOS As FileUtilities.LogFile, ByRef MaterialInfo As CountryLookup.ProjectModel)
            Dim StageNumber As Integer
            Dim i As Integer
            Dim nWales = ColWales.Count - 1
            Dim nStages As Integer = x.GetNumberOfStages
            Dim tmpCode As New SoilCodeDefaults.SoilCodeSet
            ' Sized nStages + 1 so that stage indices up to nStages are valid; this array is later
            ' passed to CalculateCapacity as its per-stage load factors.
            Dim CurrentWallFS(nStages) As Double
            Dim CurrentIn(nStages) As Boolean

            For i = BinaryResources.GetInt(1) To nWales
                ColWales(i).ResetResults(nStages, True)
                ColWales(i).ResetInputStages(nStages)
            Next

            ' An exception in any stage ends the stage loop early, but the capacity checks and
            ' SetEnvelopeStages below still run on whatever was stored.
            Try
                For StageNumber = BinaryResources.GetInt(1) To nStages
                    ' tmpCode is refilled for each stage and phase before it is logged and handed
                    ' to SolveWaleBeam.
                    x.Return_TempUserCode(StageNumber, PhaseNumber, tmpCode)

                    If Not cBIOS Is Nothing Then cBIOS.WriteSoilCodeCaseTable(tmpCode, BinaryResources.GetInt(1))
                    ' Starts from a BinaryResources default. The wall stage's UseWallFS can
                    ' override it, then the code case's UseWallFS can; because the code case is
                    ' checked last, it wins when both are set.
                    CurrentWallFS(StageNumber) = BinaryResources.GetDouble(9)
                    CurrentIn(StageNumber) = BinaryResources.GetInt(1) <> 0
                    If x.Walls(BinaryResources.GetInt(1)).Stages(StageNumber).UseWallFS = True Then
                        CurrentIn(StageNumber) = True
                        CurrentWallFS(StageNumber) = x.Walls(BinaryResources.GetInt(1)).Stages(StageNumber).FS_STR_Wall
                    End If

                    If tmpCode.Cases(BinaryResources.GetInt(1)).UseWallFS = True Then
                        CurrentIn(StageNumber) = True
                        CurrentWallFS(StageNumber) = tmpCode.Cases(BinaryResources.GetInt(1)).F_Wall
                    End If


                    For i = BinaryResources.GetInt(1) To nWales
                        ' A wale's activity per stage is copied from its support. Inactive wales
                        ' are skipped, so their load entries for that stage are not written here.
                        ColWales(i).IsActive(StageNumber) = x.Supports2(ColWales(i).Supportindex).IsActive(StageNumber)
                        If ColWales(i).IsActive(StageNumber) = False Then Continue For
                        ColWales(i).SolveWaleBeam(StageNumber, x, S2k, tmpCode, cBIOS, MaterialInfo)
                    Next
                Next
            Catch ex As Exception

            End Try

            Try
                For i = BinaryResources.GetInt(1) To nWales
                    Try
                        ' Each wale has its own Try, so a failure in one wale's check does not
                        ' stop the others.
                        ColWales(i).CalculateCapacity(CurrentPhaseIndex, i, AASTOCode, SoilCode, MaterialInfo.Concrete, MaterialInfo.Steel, MaterialInfo.RebarSteel, x.ProjectInfo, x, CurrentWallFS, S2k, MaterialInfo)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            ' The envelope is built through one record, which receives the whole list.
            ColWales(BinaryResources.GetInt(1)).SetEnvelopeStages(ColWales)
        End Sub
        ''' <summary>
        ''' Takes the factor applied to self-weight from the code case's F_LP and Fyd from a
        ''' BinaryResources constant, then delegates to CalculateWalebeamLoads.
        ''' </summary>
        Public Sub SolveWaleBeam(ByRef StageNumber As Integer, ByRef x As SummaryTableBuilder.DesignSection, ByRef S2k As List(Of WaleSectionModule.WaleSection), ByRef tmpCode As SoilCodeDefaults.SoilCodeSet, ByRef cBIOS As FileUtilities.LogFile, ByRef MaterialInfo As CountryLookup.ProjectModel)
            Dim CurrentWallFS As Double
            Dim Fyd As Double
            Dim nStages As Integer = x.GetNumberOfStages

            CurrentWallFS = tmpCode.Cases(BinaryResources.GetInt(1)).F_LP
            Fyd = BinaryResources.GetDouble(9)

            CalculateWalebeamLoads(StageNumber, x, S2k, Fyd, CurrentWallFS, cBIOS, MaterialInfo)
        End Sub
        ''' <summary>
        ''' Turns the support force for one stage into loads on this wale. The force is split into
        ''' two components by the support-to-wale angle. Each component is solved with the point or
        ''' uniform load formulas, and self-weight effects are added. The two parts are combined
        ''' with Fyd and FS into MomentX, MomentY, NormalForces and Bearings.
        ''' </summary>
        Public Sub CalculateWalebeamLoads(ByRef StageNumber As Integer, ByRef x As SummaryTableBuilder.DesignSection, ByRef S2k As List(Of WaleSectionModule.WaleSection), ByRef Fyd As Double, ByRef FS As Double, ByRef cBIOS As FileUtilities.LogFile, ByRef MaterialInfo As CountryLookup.ProjectModel)
            Dim FxinLp As Double
            Dim FyinLp As Double
            Dim Pdesign As Double
            Dim Fx As Double
            Dim Fy As Double
            Dim FinALoc As Double
            Dim Ly As Double
            Dim AngleOfRotRad As Double
            Dim nBeams As Integer

            If IsActive(StageNumber) = False Then Exit Sub
            Dim Fxin_ As Double

            Dim Fxin0_ As Double
            Dim Fyin0_ As Double
            Dim Fyin_ As Double

            Dim deltaLFxin0_ As Double
            Dim deltaLFyin0_ As Double
            Dim ReactionXPLoad0 As Double
            Dim ReactionYPLoad0 As Double

            ' Holds the support spacing; the support force divided by it gives force per unit
            ' length. A zero spacing gives an infinite or NaN value through Double division, not
            ' an exception.
            Dim WallSectionNumber As Double = x.Supports2(Supportindex).Spacing
            Dim WallSection As Double = x.Walls(Wallindex).MyWall.WallSpacing()

            Dim CurrentF As Double
            ' Without a right wall, the support's AxialForces are used. With one, FxST is used
            ' when this wale sits on the support's own wall, and FxEND otherwise. Abs drops the
            ' sign.
            If x.UseRightWall = False Then
                CurrentF = Math.Abs(x.Supports2(Supportindex).AxialForces(StageNumber) / WallSectionNumber)
            ElseIf Wallindex = x.Supports2(Supportindex).WallIndex Then
                CurrentF = Math.Abs(x.Supports2(Supportindex).FxST(StageNumber) / WallSectionNumber)
            Else
                CurrentF = Math.Abs(x.Supports2(Supportindex).FxEND(StageNumber) / WallSectionNumber)
            End If
            ' The support-to-wale angle difference is scaled by a ratio of two BinaryResources
            ' constants and then fed to Cos and Sin. The components use Abs, so both are
            ' non-negative.
            AngleOfRotRad = (x.Supports2(Supportindex).Angle - Angle) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            nBeams = 1

            ' More than one beam is counted only for section type 0 when the S2k section is Type
            ' 0, its BM.Type differs from the resource value and UseMultipleBeams is set. The
            ' count is stored in Me.nBeams, which CalculateSteelCap also uses.
            If WalerSectionType = 0 Then
                If S2k(Index).Type = 0 AndAlso S2k(Index).BM.Type <> BinaryResources.GetInt(2) AndAlso S2k(Index).UseMultipleBeams = True Then nBeams = S2k(Index).nBeams
            End If
            Me.nBeams = nBeams
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Nbeams = " & Me.nBeams)
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Angle of Wale = " & Angle)
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Angle of Support = " & x.Supports2(Supportindex).Angle)
            ' A point load is the per-length force times the wall spacing, applied over the wall
            ' spacing. Example: CurrentF 50 and WallSection 2 give 100, split into 100·|cos| and
            ' 100·|sin|. A uniform load keeps the per-length force over the support spacing.
            If IsPointLoad = True Then
                FinALoc = WallSection
                FyinLp = CurrentF * WallSection
                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Pdesign = " & FyinLp)
                FxinLp = FyinLp * Abs(Cos(AngleOfRotRad))
                FyinLp = FyinLp * Abs(Sin(AngleOfRotRad))

                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("FxinLp = " & FxinLp)
                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("FyinLp = " & FyinLp)

            Else
                FinALoc = WallSectionNumber
                FxinLp = CurrentF * Abs(Cos(AngleOfRotRad))
                FyinLp = CurrentF * Abs(Sin(AngleOfRotRad))

                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Fdesign = " & CurrentF)
                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("FxinLp = " & FxinLp)
                If Not cBIOS Is Nothing Then cBIOS.WriteMSG("FyinLp = " & FyinLp)

            End If

            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Fyd = " & Fyd & " Fsater = " & FS)

            ' The load length is kept in LoadX, which CalculateSteelCap uses as Lx.
            LoadX = FinALoc
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Lload = " & FinALoc)

            If IsPointLoad = True Then
                ' The X component is solved over the load length. The ByRef outputs are v into
                ' deltaLFxin0_, M into Fxin0_ and the reaction into ReactionXPLoad0.
                SolvePointLoads(FxinLp, FinALoc, BaseType, deltaLFxin0_, Fxin0_, ReactionXPLoad0, cBIOS)
            Else
                SolveUniformLoads(FxinLp, FinALoc, BaseType, deltaLFxin0_, Fxin0_, ReactionXPLoad0, cBIOS)
            End If


            ' The Y component is solved over the unbraced length instead. Ltotal takes the longer
            ' of the two lengths.
            Ly = SetMyUnbracedLy(x)
            LunbracedY = Ly
            Ltotal = Math.Max(Ly, FinALoc)
            Pdesign = SetDeadLoad(x.ProjectInfo, S2k, MaterialInfo)
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Pdesign = " & Pdesign)
            If Not cBIOS Is Nothing Then cBIOS.WriteMSG("Ly = " & Ly)

            If IsPointLoad = True Then
                SolvePointLoads(FyinLp, Ly, BaseType, deltaLFyin0_, Fyin0_, ReactionYPLoad0, cBIOS)
            Else
                SolveUniformLoads(FyinLp, Ly, BaseType, deltaLFyin0_, Fyin0_, ReactionYPLoad0, cBIOS)
            End If


            ' Self-weight Pdesign is split by the wale's own Angle, with Sin to X and Cos to Y.
            ' Fxin_ and Fyin_ raise Ly to a resource exponent over a resource divisor; Fx and Fy
            ' use Ly over another resource constant. The first pair is multiplied by nBeams.
            Fxin_ = Pdesign * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * (Ly ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
            Fyin_ = Pdesign * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * (Ly ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
            Fx = Pdesign * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Ly / BinaryResources.GetDouble(11)
            Fy = Pdesign * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Ly / BinaryResources.GetDouble(11)
            Deflection(StageNumber) = Fxin_ * nBeams
            AxialForce3(StageNumber) = Fyin_ * nBeams
            Displacement(StageNumber) = deltaLFxin0_
            Inertia(StageNumber) = deltaLFyin0_
            LeftWallLoad(StageNumber) = Fxin0_
            Curvatures(StageNumber) = Fyin0_
            AxialLoad(StageNumber) = SetAxialLoad(x, StageNumber)
            ' '--------------------------- MomentX MomentY
            MomentX(StageNumber) = Displacement(StageNumber) * Fyd + Deflection(StageNumber) * FS
            MomentY(StageNumber) = Inertia(StageNumber) * Fyd + AxialForce3(StageNumber) * FS
            AxialForce(StageNumber) = AxialLoad(StageNumber)
            NormalForces(StageNumber) = ReactionXPLoad0 * Fyd + Fx * FS
            Bearings(StageNumber) = ReactionYPLoad0 * Fyd + Fy * FS

        End Sub
    End Class

End Module
