Option Strict Off
Imports MathNet.Numerics.LinearAlgebra

Partial Module SummaryTableBuilder

    Partial Public Class DesignSection




        Public Ties() As GraphDrawing2.SeriesStyle

        ''' <summary>
        ''' When set, PassDeadmanImpactFactorsToBothWalls copies per-stage data to the second wall
        ''' and ExamineSameXpointsStage also checks the second wall's stages; when clear, both
        ''' methods touch only the first wall.
        ''' </summary>
        Public UseRightWall As Boolean

        ''' <summary>
        ''' Counted as a restricted feature by ExamineLimitedVersion, which also resets this flag
        ''' after logging it, so it reads differently after that check runs.
        ''' </summary>
        Public UseCustomLineMode As Boolean

        Public MinDepth As Double

        Public Const DefaultStageIndex As Integer = 1

#Region "SoilCode Functions"

        ''' <summary>
        ''' Returns S.F.used in this stage of the soil code used. 
        ''' </summary>
        ''' <param name="k">Number of Stage</param>
        ''' <param name="bIsPhiRedQ">Is the SF PHI red Q ?</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function WallSafetyFactorUsed(ByRef k As Integer, ByRef bIsPhiRedQ As Boolean) As Double
            ' F_Wall starts as a resource default and is returned unchanged unless one of the
            ' branches below finds a wall factor that is switched on; bIsPhiRedQ is an output flag
            ' that each override rewrites alongside F_Wall.
            Dim F_Wall = BinaryResources.GetDouble(9)
            bIsPhiRedQ = BinaryResources.GetInt(1) <> 0
            ' Whether multiple codes are in use is read from the stage at the resource index,
            ' while the single-code branch below reads stage k, so the two branches can look at
            ' different stages.
            If Not Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                If Stages(k).SoilCode_Use Then
                    ' A soil-code case overrides the default only when its own UseWallFS is set;
                    ' otherwise F_Wall keeps the resource default even though the stage uses a
                    ' soil code.
                    If SoilCodeDefaults.Columns(Stages(k).SoilCode_Index).Cases(Stages(k).SoilCode_Case).UseWallFS Then
                        F_Wall = SoilCodeDefaults.Columns(Stages(k).SoilCode_Index).Cases(Stages(k).SoilCode_Case).F_Wall
                        bIsPhiRedQ = BinaryResources.GetInt(1) <> 0
                    End If
                Else
                    ' Without a soil code, the stage's own FS_STR_Wall is used, but only when the
                    ' stage enables its wall factor.
                    If Stages(k).UseWallFS Then
                        F_Wall = Stages(k).FS_STR_Wall
                        bIsPhiRedQ = BinaryResources.GetInt(0) <> 0
                    End If
                End If
            Else
                ' In multiple-code mode the first enabled code found by Return_CurrentUserSoilCode
                ' decides. Its case's F_Wall wins when it has UseWallFS; otherwise the stage's own
                ' factor is the fallback.
                Dim userCode = Return_CurrentUserSoilCode()
                If Not SoilCodeDefaults.ColumnList(userCode).Cases(BinaryResources.GetInt(1)).UseWallFS Then
                    If Stages(k).UseWallFS Then
                        F_Wall = Stages(k).FS_STR_Wall
                        bIsPhiRedQ = BinaryResources.GetInt(0) <> 0
                    End If
                Else
                    F_Wall = SoilCodeDefaults.ColumnList(userCode).Cases(BinaryResources.GetInt(1)).F_Wall
                    bIsPhiRedQ = BinaryResources.GetInt(1) <> 0
                End If
            End If
            Return F_Wall
        End Function
        ''' <summary>
        ''' Convenience overload: resolves the active user code through Return_UserCodeIndex and
        ''' hands off to the three-argument overload, which fills GSC.
        ''' </summary>
        Public Sub Return_TempUserCode(ByRef k As Integer, ByRef GSC As SoilCodeDefaults.SoilCodeSet)
            Dim codeIndex = Return_UserCodeIndex()
            Return_TempUserCode(k, codeIndex, GSC)
        End Sub

        ''' <summary>
        ''' Each of the three steel code selections is replaced by whatever NewerSteelCodeExists
        ''' returns for it, so it may stay the same or move to another code record.
        ''' </summary>
        Public Sub ExamineNewerSteelCodes()
            MySteelCode = NewerSteelCodeExists(MySteelCode)
            MySupportSteelCodeALL = NewerSteelCodeExists(MySupportSteelCodeALL)
            MySupportSteelCodeULT = NewerSteelCodeExists(MySupportSteelCodeULT)
        End Sub

        ''' <summary>
        ''' When the two support codes differ, ULT is aligned to ALL only if ALL's code record is
        ''' enabled; otherwise the mismatch is left in place.
        ''' </summary>
        Public Sub ExamineCodeCompatibility()
            If MySupportSteelCodeALL <> MySupportSteelCodeULT Then
                If SteelCodes.CodeRecords(MySupportSteelCodeALL).IsEnabled Then
                    MySupportSteelCodeULT = MySupportSteelCodeALL
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the deadman impact factor and stage flag for every stage, up to and including
        ''' GetNumberOfStages, from the wall at one resource index to the wall at the other.
        ''' </summary>
        Public Sub PassDeadmanImpactFactorsToBothWalls()
            If UseRightWall Then
                For k = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Walls(BinaryResources.GetInt(0)).Stages(k).DeadmanImpactFactor = Walls(BinaryResources.GetInt(1)).Stages(k).DeadmanImpactFactor
                    Walls(BinaryResources.GetInt(0)).Stages(k).StageFlag = Walls(BinaryResources.GetInt(1)).Stages(k).StageFlag
                Next
            End If
        End Sub


        ''' <summary>
        '''If Service code can be applied then return the service concrete code index of the calculation code.
        ''' </summary>
        ''' <param name="m">Calculation concrete code</param>
        ''' <param name="Steel_Code_Index">Calculation steel code index</param>
        Public Function ExamineIfServiceConcreteCodeCanBeApplied(ByRef m As Integer, ByRef Steel_Code_Index As Integer) As Integer
            ' Result starts as the calculation code m, so every early return and any caught
            ' exception hand back m unchanged; only a full pass of the checks below yields the
            ' service code.
            Dim Result As Integer = m
            Dim k As Integer
            'CheckServiceConcreteCode Exists
            Dim Service_Concrete_Index As Integer = -1
            Try
                ' The material must both have a service code and carry the expected IsServiceCode
                ' value before its ServiceCodeIndex is taken.
                If SlabDesign.MaterialCodes(m).HasServiceCode And SlabDesign.MaterialCodes(m).IsServiceCode = BinaryResources.GetInt(1) Then
                    Service_Concrete_Index = SlabDesign.MaterialCodes(m).ServiceCodeIndex
                Else
                    Return Result
                End If
                ' In multiple-code mode the case of the code at Steel_Code_Index must be a service
                ' case, or m is returned.
                If Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                    If SoilCodeDefaults.ColumnList(Steel_Code_Index).Cases(BinaryResources.GetInt(1)).IsService Then
                        If Service_Concrete_Index >= BinaryResources.GetInt(1) Then
                            'ok
                        End If
                    Else
                        Return Result
                    End If
                End If
                ' Every stage that uses a soil code above the resource index threshold must have
                ' its selected case marked IsService; a single non-service stage returns m.
                For k = BinaryResources.GetInt(1) To GetNumberOfStages()
                    If Walls(BinaryResources.GetInt(1)).Stages(k).SoilCode_Use And Walls(BinaryResources.GetInt(1)).Stages(k).SoilCode_Index > BinaryResources.GetInt(1) Then
                        If Not SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(k).SoilCode_Index).Cases(Walls(BinaryResources.GetInt(1)).Stages(k).SoilCode_Case).IsService Then
                            Return Result
                        End If
                    End If
                Next
                Result = Service_Concrete_Index
            Catch ex As Exception

            End Try
            Return Result
        End Function


        ''' <summary>
        ''' Builds GSC in three passes: it resets the cases and seeds them from a default column,
        ''' then overwrites them from the stage's single soil code or from the chosen multiple code,
        ''' and finally scales the result by the factor at DesignIndex.
        ''' </summary>
        Public Sub Return_TempUserCode(ByRef k As Integer, ByRef codeIndex As Integer, ByRef GSC As SoilCodeDefaults.SoilCodeSet)

            'User code
            If GSC Is Nothing Then
                GSC = New SoilCodeDefaults.SoilCodeSet
            End If
            GSC.ResetCases(BinaryResources.GetInt(1))
            Dim Stage_StealCode_Index = BinaryResources.GetInt(1)
            GSC.Cases(BinaryResources.GetInt(1)) = SoilCodeDefaults.Columns(Stage_StealCode_Index).Cases(BinaryResources.GetInt(1)).Clone
            ' k is clamped to the last stage. For example, k = 7 with 5 stages reads stage 5.
            Dim sKmn2 = Math.Min(k, GetNumberOfStages())
            If Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Use And Walls(BinaryResources.GetInt(1)).Stages(sKmn2).UseMultipleCodes = BinaryResources.GetInt(1) Then
                GSC.Name = SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).Name
                GSC.Cases(BinaryResources.GetInt(1)) = SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).Cases(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Case).Clone
                ' A failure while copying pile resistance cases is swallowed, so GSC can be left
                ' with only part of the list.
                Try
                    GSC.PileResistanceCases.Clear()
                    For Each tmp In SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).PileResistanceCases
                        GSC.PileResistanceCases.Add(tmp.Clone)
                    Next
                Catch ex As Exception

                End Try
                Try
                    GSC.Reinforcements.Clear()
                    ' The upper bound is the count minus a resource offset. Each slot is first
                    ' added as a new PileResistanceFactor and then filled by CopyTo, which relies
                    ' on indices lining up with the loop start.
                    Dim tPp = SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).Reinforcements.Count - BinaryResources.GetInt(0)
                    For tP = BinaryResources.GetInt(1) To tPp
                        GSC.Reinforcements.Add(New SoilCodeDefaults.PileResistanceFactor)
                        SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).Reinforcements(tP).CopyTo(GSC.Reinforcements(tP))
                    Next
                Catch ex As Exception
                End Try
                GSC.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).Factors)
                GSC.DefaultCaseIndex = SoilCodeDefaults.Columns(Walls(BinaryResources.GetInt(1)).Stages(sKmn2).SoilCode_Index).DefaultCaseIndex
            Else
                ' The multiple-code branch runs only when the stage uses multiple codes and
                ' codeIndex is flagged in Mult_Codes. Otherwise GSC keeps the default seed from
                ' above. This branch does not set DefaultCaseIndex, so the switch below uses
                ' whatever value GSC already held.
                If Walls(BinaryResources.GetInt(1)).Stages(sKmn2).UseMultipleCodes And Walls(BinaryResources.GetInt(1)).Stages(sKmn2).Mult_Codes(codeIndex) Then
                    GSC.Cases(BinaryResources.GetInt(1)) = SoilCodeDefaults.ColumnList(codeIndex).Cases(BinaryResources.GetInt(1)).Clone
                    Try
                        ' F_LPfavor is reset to a resource default after the case is taken from
                        ' the code column.
                        GSC.Cases(BinaryResources.GetInt(1)).F_LPfavor = BinaryResources.GetDouble(9)
                        Dim ktPp = SoilCodeDefaults.ColumnList(codeIndex).PileResistanceCases.Count - BinaryResources.GetInt(0)
                        GSC.Name = SoilCodeDefaults.ColumnList(codeIndex).Name
                        GSC.PileResistanceCases.Clear()
                        For tP = BinaryResources.GetInt(1) To ktPp
                            GSC.PileResistanceCases.Add(SoilCodeDefaults.ColumnList(codeIndex).PileResistanceCases(tP).Clone)
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        Dim ktPp = SoilCodeDefaults.ColumnList(codeIndex).Reinforcements.Count - BinaryResources.GetInt(0)
                        GSC.Reinforcements.Clear()
                        For tP = BinaryResources.GetInt(1) To ktPp
                            GSC.Reinforcements.Add(New SoilCodeDefaults.PileResistanceFactor)
                            SoilCodeDefaults.ColumnList(codeIndex).Reinforcements(tP).CopyTo(GSC.Reinforcements(tP))
                        Next
                    Catch ex As Exception
                    End Try
                    GSC.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.ColumnList(codeIndex).Factors)
                End If
            End If
            ' Scaling applies only when DesignIndex falls within the Factors list.
            ' DefaultCaseIndex picks the mode. Case 0 adjusts the phi resistances by F, multiplies
            ' the pile resistances by the resource value divided by F, and adjusts the
            ' reinforcements. Case 1 multiplies the max loads. Case 2 also scales F_DriveEarth, so
            ' with F = 1.2 both the max loads and F_DriveEarth grow by 1.2.
            If Me.DesignIndex >= BinaryResources.GetInt(1) Then
                If GSC.Factors IsNot Nothing Then
                    If Me.DesignIndex <= GSC.Factors.Count - BinaryResources.GetInt(0) Then
                        Select Case GSC.DefaultCaseIndex
                            Case 0
                                'PHI FACTOR
                                Dim F = GSC.Factors(Me.DesignIndex).Value
                                SoilCodeDefaults.SoilCodeCaseAdjustPHIresistances(GSC.Cases(BinaryResources.GetInt(1)), F)
                                Call SoilCodeDefaults.PileResistanceFactors.MultiplyListByFactors(GSC.PileResistanceCases, BinaryResources.GetDouble(9) / F)
                                SoilCodeDefaults.PileResistanceFactor.AdjustListFactors(GSC.Reinforcements, F)
                            Case 1
                                'Multiply ALL SF's
                                Dim F = GSC.Factors(Me.DesignIndex).Value
                                GSC.Cases(BinaryResources.GetInt(1)).multiplyMaxLoads(F)
                            Case 2
                                Dim F = GSC.Factors(Me.DesignIndex).Value
                                GSC.Cases(BinaryResources.GetInt(1)).multiplyMaxLoads(F)
                                GSC.Cases(BinaryResources.GetInt(1)).F_DriveEarth *= F
                        End Select
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Returns the CodeIndex of the first enabled MultCode entry of the resource-indexed stage.
        ''' If that stage does not use multiple codes, no entry is enabled, or an exception occurs,
        ''' the resource default is returned.
        ''' </summary>
        Public Function Return_CurrentUserSoilCode() As Integer
            Dim codeIndex As Integer = BinaryResources.GetInt(1)
            Dim sIndex As Integer
            Try

                sIndex = BinaryResources.GetInt(1)
                If Stages(sIndex).UseMultipleCodes Then
                    Dim m As Integer
                    For m = BinaryResources.GetInt(1) To Stages(BinaryResources.GetInt(1)).MultCode.Count - BinaryResources.GetInt(0)
                        If Stages(BinaryResources.GetInt(1)).MultCode(m).Enabled Then

                            codeIndex = Stages(BinaryResources.GetInt(1)).MultCode(m).CodeIndex
                            ' Exit Try leaves both the loop and the Try, so later enabled entries
                            ' are never considered.
                            Exit Try
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
            Return codeIndex
        End Function

        Public Function Return_UserCodeIndex() As Integer
            Return Return_CurrentUserSoilCode()
        End Function

        ''' <summary>
        ''' Precedence, last match wins: the resource default, then the first wall's stage
        ''' FS_STR_Wall when UseWallFS is set, then F_Wall from the rebuilt user code case when that
        ''' case enables it. A full code set is rebuilt on every call.
        ''' </summary>
        Public Function ReturnWallFS_STR(ByRef k As Integer) As Double
            Dim SM As Double = BinaryResources.GetDouble(9)
            If Walls(BinaryResources.GetInt(1)).Stages(k).UseWallFS Then
                SM = Walls(BinaryResources.GetInt(1)).Stages(k).FS_STR_Wall
            End If
            Dim ThisStage As New SoilCodeDefaults.SoilCodeSet
            Dim m As Integer = Return_CurrentUserSoilCode()
            Return_TempUserCode(k, m, ThisStage)
            If ThisStage.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                SM = ThisStage.Cases(BinaryResources.GetInt(1)).F_Wall
            End If
            Return SM
        End Function



#End Region


        ''' <summary>
        ''' Walks the active prestressed entries. For Type 0 a value below the resource threshold is
        ''' logged and made positive with Abs; for the other type a value above it is logged and
        ''' negated. Each log entry names support number i and the old value.
        ''' </summary>
        Public Sub ExamineSupportPrestress(ByRef Sup As SoilReinforcement.Support, ByRef i As Integer, ByRef Msg_Log As String)
            Dim k As Integer
            Dim p2 = Sup.Prestress.GetUpperBound(BinaryResources.GetInt(1))
            ' Both counters start at -1, so after the loop they hold the number found minus one.
            Dim ActiveNumber = -1
            Dim PrestressedNumber = -1

            For k = BinaryResources.GetInt(1) To p2
                If Sup.IsActive(k) Then
                    ActiveNumber += BinaryResources.GetInt(0)
                    If Sup.IsPrestressed(k) Then
                        PrestressedNumber += BinaryResources.GetInt(0)
                        Select Case Sup.Type
                            Case 0
                                If Sup.Prestress(k) < BinaryResources.GetDouble(8) Then
                                    Msg_Log = Msg_Log & TextDecoder.Decode("", 60742) & i & TextDecoder.Decode("", 57952) & Sup.Prestress(k) & TextDecoder.Decode("", 58084)
                                    Sup.Prestress(k) = Math.Abs(Sup.Prestress(k))
                                End If
                            Case BinaryResources.GetInt(0)
                                If Sup.Prestress(k) > BinaryResources.GetDouble(8) Then
                                    Msg_Log = Msg_Log & TextDecoder.Decode("", 60742) & i & TextDecoder.Decode("", 58884) & Sup.Prestress(k) & TextDecoder.Decode("", 60126)
                                    Sup.Prestress(k) = -Sup.Prestress(k)
                                End If
                        End Select
                    End If
                End If
            Next
            ' When too many entries are prestressed, a message is logged and IsPrestressed is
            ' rewritten for every entry after each active one. The net effect covers every entry
            ' after the first active entry.
            If PrestressedNumber > BinaryResources.GetInt(1) Then
                Msg_Log = Msg_Log & TextDecoder.Decode("", 60742) & i & TextDecoder.Decode("", 62367)
                For k = BinaryResources.GetInt(1) To p2
                    If Sup.IsActive(k) Then
                        If k + BinaryResources.GetInt(0) <= p2 Then
                            For kk = k + BinaryResources.GetInt(0) To p2
                                Sup.IsPrestressed(kk) = BinaryResources.GetInt(1) <> 0
                            Next
                        End If
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' Scans the pressure profile points. The first point above y whose pressure equals the
        ''' resource value flips Passed and ends the scan. Integer resources convert to Boolean here
        ''' under Option Strict Off.
        ''' </summary>
        Public Function ExamineCustomWaterInt(ByRef wpL As UnitConversions.PressureProfile, ByRef y As Double) As Boolean
            Dim Passed As Boolean = BinaryResources.GetInt(1)

            Dim m As Integer
            For m = BinaryResources.GetInt(1) To wpL.Points.Count - BinaryResources.GetInt(0)
                If wpL.Y(m) > y And wpL.P(m) = BinaryResources.GetDouble(8) Then
                    Passed = BinaryResources.GetInt(0)
                    Exit For
                End If
            Next

            Return Passed
        End Function

        ''' <summary>
        ''' ct counts the restricted features found: extra walls, anchors, springs with more
        ''' supports, and custom line mode. The first check assigns a rather than appending, so any
        ''' text passed in is discarded. Results keeps Boolean's default unless ct passes the
        ''' threshold, which also prefixes a header to a.
        ''' </summary>
        Public Function ExamineLimitedVersion(ByRef a As String) As Boolean
            Dim Results As Boolean
            Dim ct = BinaryResources.GetInt(1)

            If GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                a = TextDecoder.Decode("", 58013)
                ct += BinaryResources.GetInt(0)
            End If

            If Anchors.Count <> 0 Then
                a += TextDecoder.Decode("", 59467)
                ct += BinaryResources.GetInt(0)
            End If
            If UseSprings Then 'SPRINGS
                If Supports2.Count <> 0 Then
                    If Supports2.Count - BinaryResources.GetInt(0) > BinaryResources.GetInt(1) Then
                        a += TextDecoder.Decode("", 62466)
                        ct += BinaryResources.GetInt(0)
                    End If
                End If
            End If
            If UseCustomLineMode Then
                a += TextDecoder.Decode("", 58914)
                ct += BinaryResources.GetInt(0)
                UseCustomLineMode = BinaryResources.GetInt(1)
            End If
            If ct > BinaryResources.GetInt(1) Then
                a = TextDecoder.Decode("", 59448) & a
                Results = BinaryResources.GetInt(0)
            End If
            Return Results
        End Function

        Public Function ExamineWalerBeams(ByRef Props As CountryLookup.ProjectModel) As String
            Dim Msg_Log As String = ""
            If Beams.Count <> 0 Then
                Dim i As Integer
                Dim LastSupportIndex = Supports2.Count - BinaryResources.GetInt(0)
                If LastSupportIndex >= BinaryResources.GetInt(1) Then
                    Try
                        Dim kLp As Integer = Beams.Count - BinaryResources.GetInt(0)
                        ' Beams pointing past the last support are deleted, iterating backwards so
                        ' a deletion does not shift indices not yet visited.
                        For i = kLp To BinaryResources.GetInt(1) Step -1
                            If Beams(i).Supportindex > LastSupportIndex Then
                                Msg_Log = Msg_Log & TextDecoder.Decode("", 59715) & i & TextDecoder.Decode("", 63332)
                                BeamDesignHelpers.DeleteWaleBeam(Beams, i, BinaryResources.GetInt(1) <> 0, Me, Props)
                            End If
                        Next
                        ' Each beam is then given support coordinates with its own index. The
                        ' bound kLp was computed before the deletions.
                        For i = BinaryResources.GetInt(1) To kLp
                            Beams(i).PassSupportCoordinates(Me, BinaryResources.GetInt(1), Props.DesignLoads, i, Props.Connectors2, Props.Bearings, Props)
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' When nothing was logged the function falls through and returns Nothing rather than
            ' an empty string.
            If Msg_Log <> "" Then

                Return Msg_Log
            End If
        End Function


        ''' <summary>
        ''' Concatenates the surface-point messages for every stage of the first wall, then for the
        ''' second wall's stages when UseRightWall is set.
        ''' </summary>
        Public Function ExamineSameXpointsStage() As String
            Dim Results As String = ""
            For k = BinaryResources.GetInt(1) To GetNumberOfStages()
                Dim MSsg = ""
                MSsg = ExamineSameXPointsInSurfaceNextToWall(Walls(BinaryResources.GetInt(1)).Stages(k), k)
                Results += MSsg

            Next
            If UseRightWall Then
                For k = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Dim MSsg = ""
                    MSsg = ExamineSameXPointsInSurfaceNextToWall(Walls(BinaryResources.GetInt(0)).Stages(k), k)
                    Results += MSsg

                Next
            End If
            Return Results
        End Function

    End Class

End Module
