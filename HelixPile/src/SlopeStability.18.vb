Imports DeepEx.GMatH

Partial Module SlopeStability

    ''' <summary>
    ''' Builds the WallMat assignments for one material slot by multiplying each modulus of Wall by
    ''' the factor Es and joining the pieces with semicolons. Es starts as resource value 86. WT = 1
    ''' swaps in resource value 305, and WT of 2 or more uses ParamMat.Width * ParamMat.Depth
    ''' instead. With Width 1 and Depth 0.8, an Econc of 30000 is written as 24000. A WT of 0 or
    ''' below keeps the default.
    ''' </summary>
    Function PAR_ADD_WALLMAT(ByRef Wall As WallDesign.Wall, IDWALLMAT As Integer, WT As Integer, ByRef ParamMat As ProjectInfoHelper.ProjectInfo2) As String
        Dim out As String = "" : Dim Es As Double = BinaryResources.GetDouble(86)

        If WT = 1 Then Es = BinaryResources.GetDouble(305)
        If WT >= 2 Then Es = ParamMat.Width * ParamMat.Depth
        ' The products become text through VB string concatenation, so their format follows the
        ' current culture's number settings.
        out = "WallMat[" & IDWALLMAT & "].Econc=" & Wall.Econc * Es & ";"
        out = out & "WallMat[" & IDWALLMAT & "].Esteel=" & Wall.Esteel * Es & ";"
        ' Only user-defined sections add a BeamEs entry. It reads the first entry of UserBeams, so
        ' such a wall needs at least one user beam.
        If Wall.WallType = FPWallTypes.UserSection Then out &= "WallMat[" & IDWALLMAT & "].BeamEs=" & Wall.UserBeams(0).ElasticModulus * Es & ";"

        Return out
    End Function

    ''' <summary>
    ''' Writes a beam line only when the stage's fa flag differs from the previous stage. At stage 0
    ''' a set flag alone is enough. A flag that became True uses one opening text, and a flag that
    ''' became False uses another; both wrap BeamName with the same closing text. StageIndex must be
    ''' a valid index into StageList.
    ''' </summary>
    Public Function AddParatieWallBeam(ByRef StageList As List(Of StageListHelpers.StageSettings), ByRef BeamName As String, ByRef StageIndex As Integer, ByRef Prefix As String) As String
        Dim BeamOut As String = ""

        If StageIndex = 0 Then
            If StageList(StageIndex).fa Then
                BeamOut = Prefix & TextDecoder.Decode("", 63239) & BeamName & TextDecoder.Decode("", 57534)
            End If
        ElseIf StageList(StageIndex).fa <> StageList(StageIndex - 1).fa Then
            If StageList(StageIndex).fa Then
                BeamOut = Prefix & TextDecoder.Decode("", 63239) & BeamName & TextDecoder.Decode("", 57534)
            Else
                BeamOut = Prefix & TextDecoder.Decode("", 63601) & BeamName & TextDecoder.Decode("", 57534)
            End If
        End If

        ' When no line was built, the function's return value is never assigned, so callers get
        ' Nothing rather than an empty string.
        If BeamOut <> "" Then
            AddParatieWallBeam = BeamOut
        End If
    End Function

    ''' <summary>
    ''' Scans every support in WallList and records each run of consecutive active levels 0..NIDZ as
    ''' one entry in the four parallel ByRef arrays. Each entry holds a name, the support's position
    ''' in WallList, the first active level and the first level after the run. InsertLineSupportType
    ''' picks which supports qualify: 0 selects WallIndex 0 and 1 selects WallIndex 1, both with
    ''' WallIndexEnd not above 0, while -1 selects the index pairs 0/1 and 1/0. Each IsActive must
    ''' hold at least NIDZ + 1 entries.
    ''' </summary>
    Public Sub PAR_DET_SUPPORTS(ByRef WallList As List(Of SoilReinforcement.Support), ByRef InsertLineSupportType As Integer, ByRef supportNames As String(), ByRef WallIndexList As Integer(), ByRef SupportLevelIndexList As Integer(),
                                ByRef EndSupportLevelIndexList As Integer(), ByRef NIDZ As Integer)
        Dim WallIndex, SupportLevelIndex As Integer
        Dim Includelast As Integer = -1
        ' TotalInclude is the last filled slot and runs across all supports, so names are numbered
        ' over the whole list. Because it starts at -1 on each call, the arrays are rebuilt from
        ' slot 0 whenever a run is found, and they keep their old contents only when none is
        ' found.
        Dim TotalInclude As Integer = -1


        For WallIndex = 0 To WallList.Count - 1
            ' Includelast is -1 outside a run and 0 inside one. It is reset for each support, so a
            ' run never carries over from one support to the next.
            Includelast = -1

            Select Case InsertLineSupportType
                Case 0
                    'strut
                    If WallList(WallIndex).WallIndex = 0 And WallList(WallIndex).WallIndexEnd > 0 = False Then

                        Includelast = -1
                        ' Example with NIDZ = 4 and IsActive F,T,T,F,T: level 1 opens Strut0 with
                        ' end 5, and level 3 closes it with end 3. Level 4 then opens Strut1,
                        ' which keeps end 5 because no inactive level follows.
                        For SupportLevelIndex = 0 To NIDZ

                            If WallList(WallIndex).IsActive(SupportLevelIndex) And Includelast < 0 Then
                                TotalInclude = TotalInclude + 1

                                ' Each new run grows all four arrays by one slot with ReDim
                                ' Preserve, so earlier entries survive and the arrays stay the
                                ' same length.
                                ReDim Preserve supportNames(TotalInclude + 0)
                                ReDim Preserve WallIndexList(TotalInclude + 0)
                                ReDim Preserve SupportLevelIndexList(TotalInclude + 0)
                                ReDim Preserve EndSupportLevelIndexList(TotalInclude + 0)


                                supportNames(TotalInclude) = "Strut" & TotalInclude
                                WallIndexList(TotalInclude) = WallIndex
                                SupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                ' NIDZ + 1 marks a run that lasts to the final level. It is
                                ' overwritten only if an inactive level is met later.
                                EndSupportLevelIndexList(TotalInclude) = NIDZ + 1

                                Includelast = 0
                            End If
                            If WallList(WallIndex).IsActive(SupportLevelIndex) = False And Includelast = 0 Then
                                ' The end level is exclusive: it is the first inactive level after
                                ' the run.
                                EndSupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                Includelast = -1
                            End If

                        Next

                    End If
                Case 1
                    'anchor
                    If WallList(WallIndex).WallIndex = 1 And WallList(WallIndex).WallIndexEnd > 0 = False Then

                        Includelast = -1
                        For SupportLevelIndex = 0 To NIDZ

                            If WallList(WallIndex).IsActive(SupportLevelIndex) And Includelast < 0 Then
                                TotalInclude = TotalInclude + 1

                                ReDim Preserve supportNames(TotalInclude + 0)
                                ReDim Preserve WallIndexList(TotalInclude + 0)
                                ReDim Preserve SupportLevelIndexList(TotalInclude + 0)
                                ReDim Preserve EndSupportLevelIndexList(TotalInclude + 0)


                                supportNames(TotalInclude) = "Anchor" & TotalInclude
                                WallIndexList(TotalInclude) = WallIndex
                                SupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                EndSupportLevelIndexList(TotalInclude) = NIDZ + 1

                                Includelast = 0
                            End If
                            If WallList(WallIndex).IsActive(SupportLevelIndex) = False And Includelast = 0 Then
                                EndSupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                Includelast = -1
                            End If

                        Next

                    End If


            End Select

            ' This second Select matches only -1, so for any call at most one of the two Select
            ' blocks does work for a support.
            Select Case InsertLineSupportType
                Case -1
                    ' Supports running from index 0 to 1 here, and from 1 to 0 in the next block,
                    ' are both named other plus the running count. A support can match at most one
                    ' of the two tests.
                    If WallList(WallIndex).WallIndex = 0 And WallList(WallIndex).WallIndexEnd = 1 Then

                        Includelast = -1
                        For SupportLevelIndex = 0 To NIDZ

                            If WallList(WallIndex).IsActive(SupportLevelIndex) And Includelast < 0 Then
                                TotalInclude = TotalInclude + 1

                                ReDim Preserve supportNames(TotalInclude + 0)
                                ReDim Preserve WallIndexList(TotalInclude + 0)
                                ReDim Preserve SupportLevelIndexList(TotalInclude + 0)
                                ReDim Preserve EndSupportLevelIndexList(TotalInclude + 0)


                                supportNames(TotalInclude) = "other" & TotalInclude
                                WallIndexList(TotalInclude) = WallIndex
                                SupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                EndSupportLevelIndexList(TotalInclude) = NIDZ + 1

                                Includelast = 0
                            End If
                            If WallList(WallIndex).IsActive(SupportLevelIndex) = False And Includelast = 0 Then
                                EndSupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                Includelast = -1
                            End If

                        Next

                    End If

                    If WallList(WallIndex).WallIndex = 1 And WallList(WallIndex).WallIndexEnd = 0 Then

                        Includelast = -1
                        For SupportLevelIndex = 0 To NIDZ

                            If WallList(WallIndex).IsActive(SupportLevelIndex) And Includelast < 0 Then
                                TotalInclude = TotalInclude + 1

                                ReDim Preserve supportNames(TotalInclude + 0)
                                ReDim Preserve WallIndexList(TotalInclude + 0)
                                ReDim Preserve SupportLevelIndexList(TotalInclude + 0)
                                ReDim Preserve EndSupportLevelIndexList(TotalInclude + 0)


                                supportNames(TotalInclude) = "other" & TotalInclude
                                WallIndexList(TotalInclude) = WallIndex
                                SupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                EndSupportLevelIndexList(TotalInclude) = NIDZ + 1

                                Includelast = 0
                            End If
                            If WallList(WallIndex).IsActive(SupportLevelIndex) = False And Includelast = 0 Then
                                EndSupportLevelIndexList(TotalInclude) = SupportLevelIndex
                                Includelast = -1
                            End If

                        Next

                    End If


            End Select


        Next

    End Sub
    ''' <summary>
    ''' Writes one line for a horizontal strut in phase PhaseIndex. The support must be active there
    ''' and NNFASIPAL &lt; PhaseIndex &lt;= DIMP_RECUT, since the test reads as PhaseIndex &gt;
    ''' NNFASIPAL And (PhaseIndex &gt; DIMP_RECUT) = False. Any other phase or type, or a strut with
    ''' UseWire set, returns an empty string.
    ''' </summary>
    Public Function PAR_GenerateVariableFor_SingleSupport(ByRef PhaseIndex As Integer, ByRef PhaseName As String, ByRef NNFASIPAL As Integer, ByRef DIMP_RECUT As Integer, ByRef Support As SoilReinforcement.Support, ByRef FPNAME As String, ByRef uDyWallEnv As CountryLookup.ProjectModel) As String
        Dim IDSection = Support.Index
        Dim UpperSup = Support.IsActive.GetUpperBound(0)


        Dim SEQUENZA As String = ""
        Dim M0TT As String = ""
        Dim WI As String = ""
        Dim CaseFound As Boolean

        If Support.IsActive(PhaseIndex) AndAlso (PhaseIndex > NNFASIPAL And PhaseIndex > DIMP_RECUT = False) Then

            SEQUENZA = PhaseName

            Select Case Support.Type
                Case FPStructureTypes.Puntone_Orizzontale
                    'strut
                    If uDyWallEnv.Slots(IDSection).UseWire = False Then
                        M0TT = 0
                        ' The capacity per unit spacing is rounded to three decimals and stored as
                        ' text, so Pult 150 with Spacing 2.5 makes WI 60. A zero Spacing gives a
                        ' non-finite double rather than an exception.
                        WI = Math.Round(Support.Pult(PhaseIndex) / Support.Spacing, 3)

                        ' Comparing the string WI with 0.0 converts it back to a number. A
                        ' capacity that rounds to zero therefore replaces the 0 in M0TT with
                        ' resource value 451.
                        If WI = 0.0 Then M0TT = BinaryResources.GetDouble(451)
                        CaseFound = True
                    End If

            End Select

        End If
        If CaseFound Then

            ' The line joins FPNAME, the phase name, M0TT and WI with fixed separator texts.
            Return FPNAME & TextDecoder.Decode("", 57378) &
                      SEQUENZA & TextDecoder.Decode("", 60638) &
                      M0TT & TextDecoder.Decode("", 60638) &
                      WI & TextDecoder.Decode("", 61870)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Walks the parallel arrays entry by entry, and each must be at least as long as
    ''' PhaseNamesList. Entry i passes PhaseNamesList(i) as the phase name, WallIndexList(i) as
    ''' NNFASIPAL, SupportLevelIndexList(i) as DIMP_RECUT and Supports(EndSupportLevelIndexList(i))
    ''' as the support. Every entry uses the same PhaseIndex.
    ''' </summary>
    Public Function PAR_GenerateVariableCapacityForSupports(
ByRef PhaseIndex As Integer,
ByRef PhaseNamesList As String(),
ByRef WallIndexList As Integer(),
ByRef SupportLevelIndexList As Integer(),
ByRef EndSupportLevelIndexList As Integer(),
ByRef Supports As List(Of SoilReinforcement.Support), ByRef FPNAME As String, ByRef uDyWallEnv As CountryLookup.ProjectModel) As String

        ' Out starts as Nothing. Concatenation treats that as empty, but if no support yields text
        ' the function returns Nothing.
        Dim Out As String
        Dim LoopIndex As Integer
        Dim SupportOut As String

        ' Any exception, such as an index beyond one of the arrays or Supports, ends the loop
        ' silently and returns the text built so far.
        Try
            For LoopIndex = 0 To PhaseNamesList.GetUpperBound(0)

                SupportOut = ""
                SupportOut = PAR_GenerateVariableFor_SingleSupport(PhaseIndex,
                                                               PhaseNamesList(LoopIndex),
                                                               WallIndexList(LoopIndex),
                                                               SupportLevelIndexList(LoopIndex),
                                                               Supports.Item(EndSupportLevelIndexList(LoopIndex)),
                                                               FPNAME, uDyWallEnv)

                If SupportOut <> "" Then
                    ' Each non-empty support line is preceded by a header. It holds FPNAME, the
                    ' phase index, the support's list index, its elevation rounded to three
                    ' decimals and the project's panel value.
                    Out = Out & FPNAME & TextDecoder.Decode("", 59477) &
                          PhaseIndex & TextDecoder.Decode("", 58105) &
                          EndSupportLevelIndexList(LoopIndex) & TextDecoder.Decode("", 59832) &
                          Math.Round(Supports(EndSupportLevelIndexList(LoopIndex)).Elevation, 3) & TextDecoder.Decode("", 60380) &
                          uDyWallEnv.GeneralInfo.Panel & TextDecoder.Decode("", 60170)
                    Out &= SupportOut
                End If

            Next
        Catch ex As Exception

        End Try


        Return Out

    End Function

    ''' <summary>
    ''' Same walk and argument mapping as PAR_GenerateVariableCapacityForSupports, but each entry
    ''' goes through PAR_GenerateVariableFor_Slab and no header is added. Out may again be Nothing,
    ''' and exceptions end the loop silently.
    ''' </summary>
    Public Function PAR_GenerateVariableForSlabsStruts(ByRef PhaseIndex As Integer,
ByRef PhaseNamesList As String(),
ByRef WallIndexList As Integer(),
ByRef SupportLevelIndexList As Integer(),
ByRef EndSupportLevelIndexList As Integer(), ByRef Structures As List(Of SoilReinforcement.Support), ByRef FPNAME As String) As String

        Dim Out As String
        Dim LoopIndex As Integer
        Dim ExcavationOut As String

        Try

            For LoopIndex = 0 To PhaseNamesList.GetUpperBound(0)

                ExcavationOut = ""
                ExcavationOut = PAR_GenerateVariableFor_Slab(PhaseIndex,
                                                            PhaseNamesList(LoopIndex),
                                                           WallIndexList(LoopIndex),
                                                           SupportLevelIndexList(LoopIndex),
                                                           Structures.Item(EndSupportLevelIndexList(LoopIndex)),
                                                           FPNAME)

                If ExcavationOut <> "" Then
                    Out = Out & ExcavationOut
                End If

            Next
        Catch ex As Exception

        End Try

        Return Out

    End Function
    ''' <summary>
    ''' Writes one line for an inclined strut or an active anchor in phase PhaseIndex. Unlike the
    ''' single-support case, the phase window includes its lower end: NNFASIPAL &lt;= PhaseIndex
    ''' &lt;= DIMP_RECUT. Other types return an empty string.
    ''' </summary>
    Public Function PAR_GenerateVariableFor_Slab(ByRef PhaseIndex As Integer, ByRef PhaseName As String, ByRef NNFASIPAL As Integer, ByRef DIMP_RECUT As Integer, ByRef Strut As SoilReinforcement.Support, ByRef FPNAME As String) As String
        Dim IDSection = Strut.Index
        Dim UpperSup = Strut.IsActive.GetUpperBound(0)
        Dim SEQUENZA As String = ""
        Dim TH As String = ""
        Dim M0TT As String = ""
        Dim WI As String = ""
        Dim CaseFound As Boolean

        Dim PreStresswL = ""
        If Strut.IsActive(PhaseIndex) AndAlso (PhaseIndex < NNFASIPAL = False And PhaseIndex > DIMP_RECUT = False) Then
            SEQUENZA = PhaseName
            Select Case Strut.Type
                Case FPStructureTypes.Puntone_Inclinato
                    'strut
                    If PhaseIndex > NNFASIPAL Then 'vedi nnf_sipal
                        If Strut.ThermalE(PhaseIndex) = Strut.ThermalE(Math.Max(PhaseIndex - 1, 0)) = False Then
                            ' TH is the negated PultSTR per unit spacing, rounded to four
                            ' decimals; PultSTR 200 with Spacing 4 gives -50. WI carries ThermalE,
                            ' so struts use the four-field output.
                            TH = Math.Round(-Strut.PultSTR(PhaseIndex) / Strut.Spacing, 4)
                            M0TT = 0
                            WI = Strut.ThermalE(PhaseIndex)
                            CaseFound = True
                        End If
                    ElseIf PhaseIndex = NNFASIPAL Then
                        ' At phase NNFASIPAL itself no earlier phase is compared, so any non-zero
                        ' ThermalE is enough.
                        If Strut.ThermalE(PhaseIndex) <> 0.0 Then
                            TH = Math.Round(-Strut.PultSTR(PhaseIndex) / Strut.Spacing, 4)
                            M0TT = 0
                            WI = Strut.ThermalE(PhaseIndex)
                            CaseFound = True
                        End If
                    End If
                    If CaseFound Then
                        PreStresswL = (FPNAME & TextDecoder.Decode("", 58031) & PhaseName & TextDecoder.Decode("", 63716)) & FPNAME & TextDecoder.Decode("", 57404)
                    End If
                Case FPStructureTypes.Ancoraggio_Attivo
                    If PhaseIndex > NNFASIPAL Then 'vedi nnf_sipal
                        ' Each a = b = False term means a <> b, and Or evaluates every term. An
                        ' anchor line is written when LiveLoads or ThermalE changed from the
                        ' previous phase, or when LiveLoads or AuxValue11 is non-zero.
                        If Strut.LiveLoads(PhaseIndex) = Strut.LiveLoads(Math.Max(PhaseIndex - 1, 0)) = False Or Strut.ThermalE(PhaseIndex) = Strut.ThermalE(Math.Max(PhaseIndex - 1, 0)) = False Or Strut.LiveLoads(PhaseIndex) = 0.0 = False Or Strut.AuxValue11(PhaseIndex) = 0.0 = False Then
                            ' TH is LiveLoads minus AuxValue11 and M0TT is ThermalE. WI stays
                            ' empty, so anchors use the three-field output; LiveLoads 120,
                            ' AuxValue11 20 and ThermalE 0 give TH 100 and M0TT 0.
                            TH = Strut.LiveLoads(PhaseIndex) - Strut.AuxValue11(PhaseIndex)
                            M0TT = Strut.ThermalE(PhaseIndex)

                            CaseFound = True
                        End If
                    ElseIf PhaseIndex = NNFASIPAL Then
                        ' At phase NNFASIPAL only ThermalE and LiveLoads are tested, so a non-zero
                        ' AuxValue11 alone writes nothing.
                        If Strut.ThermalE(PhaseIndex) = 0.0 = False Or Strut.LiveLoads(PhaseIndex) = 0.0 = False Then
                            TH = Strut.LiveLoads(PhaseIndex) - Strut.AuxValue11(PhaseIndex)
                            M0TT = Strut.ThermalE(PhaseIndex)
                            CaseFound = True
                        End If
                    End If

                    If CaseFound Then
                        PreStresswL = (FPNAME & TextDecoder.Decode("", 57433) & PhaseName & TextDecoder.Decode("", 63716)) & FPNAME & TextDecoder.Decode("", 60302)
                    End If
            End Select
        End If

        If CaseFound Then


            ' An empty WI drops the last field. Both forms start with FPNAME and the phase name
            ' and end with the same closing text.
            If WI = "" Then
                Return FPNAME & TextDecoder.Decode("", 63563) &
                          SEQUENZA & TextDecoder.Decode("", 62215) &
                          TH & TextDecoder.Decode("", 62215) &
                          M0TT & TextDecoder.Decode("", 63716)
            Else
                Return FPNAME & TextDecoder.Decode("", 63563) &
                          SEQUENZA & TextDecoder.Decode("", 62215) &
                          TH & TextDecoder.Decode("", 62215) &
                          M0TT & TextDecoder.Decode("", 62215) &
                          WI & TextDecoder.Decode("", 63716)
            End If
        Else
            Return ""
        End If

    End Function
    ''' <summary>Structure kinds written to the FP model</summary>
    Private Enum FPStructureTypes
        ''' <summary>
        ''' Only this value is handled by PAR_GenerateVariableFor_SingleSupport.
        ''' </summary>
        Puntone_Orizzontale = 0
        ''' <summary>
        ''' Handled only by PAR_GenerateVariableFor_Slab, which writes ThermalE as the fourth field.
        ''' </summary>
        Puntone_Inclinato = 1
        ''' <summary>
        ''' Handled only by PAR_GenerateVariableFor_Slab, which writes the net load and ThermalE in
        ''' three fields.
        ''' </summary>
        Ancoraggio_Attivo = 2
    End Enum
    ''' <summary>Wall kinds written to the FP model</summary>
    Private Enum FPWallTypes
        ''' <summary>
        ''' Only this value makes PAR_ADD_WALLMAT add a BeamEs entry.
        ''' </summary>
        UserSection = 0
    End Enum
End Module
