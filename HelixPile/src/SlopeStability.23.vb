Partial Module SlopeStability


    ''' <summary>
    ''' Γεννήτορας εντολών για την εντολή λεπτομερειών _SOIL, η οποία είναι η CHANGE στο UI
    ''' </summary>
    ''' <param name="NewSoilMaterial">Νέο υλικό</param>
    ''' <param name="SoilLayers">Δείκτες εδαφών ανά στρώση</param>
    Public Function PAR_GenerateSoilChangeCommands(ByRef NewSoilMaterial As List(Of SoilChangeFunctions.SoilChange), ByRef AppliedToSoil() As Boolean, ByRef GeoTable As BoringHelpers.Boring, ByRef SoilLayers() As Integer, nAct As Integer, nStage As Integer, VarName As String, ByRef LastVariableValue As String, ByRef PileWall As Integer, ByRef designSection As SummaryTableBuilder.DesignSection) As String
        ' StringOutput collects the text of every matching entry and layer. StringOutputTemp holds
        ' the text of one builder call, so an empty result can be told apart and skipped.
        Dim StringOutput As String = ""
        Dim StringOutputTemp As String = ""
        Try


            Dim NMove, nLayer As Integer
            ' The upper bound of the flag array limits the layer scan together with that of
            ' SoilLayers. The array itself goes unchanged to the builders, which index it by the
            ' 1-based layer number, not by Ihyper.
            Dim MaxMaterialLayers = AppliedToSoil.GetUpperBound(0)
            NMove = NewSoilMaterial.Count - 1
            ' An empty change list gives NMove = -1, and the function returns an empty string
            ' before GeoTable is read.
            If NMove < 0 Then Return ""

            ' The boring's layer count is the highest layer number a layer-targeted entry may
            ' name. Entries above it produce no text.
            Dim MaxActualGeoLayers = GeoTable.Nlayers
            Dim AppliedToLayer As Boolean = False

            ' Entries are handled independently and their text is appended in list order, so the
            ' order of NewSoilMaterial is the order of the emitted commands.
            For imove = 0 To NMove

                'Check if soil is capeable with the given wall
                If designSection.UseRightWall Then
                    ' The wall filter runs only when the design section uses a right wall.
                    ' AppliedWall 1 keeps the entry only for PileWall 0, and 2 keeps it only for
                    ' PileWall 1. Code 0 and any other code pass. Continue For here moves to the
                    ' next entry, because the layer scan has not started yet.
                    Select Case NewSoilMaterial(imove).AppliedWall
                        Case 0
                        Case 1 'Only Left Wall
                            If PileWall <> 0 Then Continue For
                        Case 2 'Only Right Wall
                            If PileWall <> 1 Then Continue For
                        Case Else

                    End Select
                End If

                ' Only entries whose activation number equals nAct produce text in this call.
                ' Every other entry is passed over.
                If NewSoilMaterial(imove).nACT = nAct Then

                    ' The scan covers indices 0 to the smaller of the two upper bounds. Example:
                    ' with flag bound 5 and SoilLayers bound 3, Ihyper runs 0 to 3, so no position
                    ' past either array is tested here.
                    For Ihyper = 0 To Math.Min(MaxMaterialLayers, SoilLayers.GetUpperBound(0))
                        ' There are two targeting modes. A layer-targeted entry names its layer
                        ' number directly and is written once. Any other entry names a soil index
                        ' and is written for every position whose SoilLayers value equals it.
                        If NewSoilMaterial(imove).IsAppliedToLayer Then
                            ' This test does not depend on Ihyper, so an out-of-range layer number
                            ' fails on every pass and the entry yields nothing.
                            If NewSoilMaterial(imove).nLayer > MaxActualGeoLayers Then Continue For
                            nLayer = NewSoilMaterial(imove).nLayer
                            AppliedToLayer = True
                        Else
                            If NewSoilMaterial(imove).Soil_Index <> SoilLayers(Ihyper) Then Continue For
                            ' The 0-based position becomes a 1-based layer number. Example:
                            ' SoilLayers = {4, 2, 2, 7} with Soil_Index 2 matches Ihyper 1 and 2,
                            ' giving commands for layers 2 and 3.
                            nLayer = Ihyper + 1
                            AppliedToLayer = False
                        End If

                        ' The temporary text is reset on each pass. A VAR code outside 0 to 13
                        ' then leaves nothing to append, and the previous layer's text is not
                        ' appended a second time.
                        StringOutputTemp = ""

                        ' VAR selects the soil property. Each builder that receives the flag array
                        ' checks the flag at the layer number, so its output depends on that flag.
                        ' The Gb, Gw, STIFAC and PERM calls pass no flag array.
                        Select Case NewSoilMaterial(imove).VAR
                            Case 0 ' γ_δ
                                ' Gd receives the flag array but does not read it. Like Gb and Gw,
                                ' its text depends only on the entry, the stage and the layer
                                ' number.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gd(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove),
                                                                         nStage, LastVariableValue)
                            Case 1 ' γ_b
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gb(GeoTable, nLayer, NewSoilMaterial(imove), nStage,
                                                                         LastVariableValue)
                            Case 2 ' γ_w
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gw(GeoTable, nLayer, NewSoilMaterial(imove), nStage,
                                                                         LastVariableValue)
                            Case 3 '   c
                                ' The stage number goes into the builder's SupportID parameter,
                                ' and nLayer fills both the numbering and the flag-index
                                ' parameters. From stage 3 on, the cohesion value is therefore
                                ' divided by the module's AY over the project Offset instead of by
                                ' fk.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_COHE(AppliedToSoil, GeoTable, nLayer,
                                                                               NewSoilMaterial(imove), nStage, nLayer,
                                                                               LastVariableValue, designSection.ProjectInfo)
                            Case 4 ' φ
                                ' The layer number is passed twice, once as the line prefix and
                                ' once as the flag index. LastVariableValue becomes the variable
                                ' name written after the prefix.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_FR(AppliedToSoil, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 5 '  Ka
                                StringOutputTemp = VarName & PAR_CHANGEcommand_KA(AppliedToSoil, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 6 ' Kp
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kp(AppliedToSoil, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 7 '  STIFAC
                                ' STIFAC takes neither the flags nor the stage, so it writes text
                                ' for every matched layer whenever the entry's TYPE is -1, 0 or 1.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_STIFAC(GeoTable, nLayer, NewSoilMaterial(imove),
                                                                             LastVariableValue)

                            Case 8 ' Su
                                ' Su uses the same stage-dependent divisor as cohesion. It is
                                ' written only where the layer flag is True, the opposite of the
                                ' c, φ, Ka and Kp builders, so for one layer only one of those two
                                ' groups produces text.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Su(AppliedToSoil, GeoTable, nLayer,
                                                                         NewSoilMaterial(imove), nStage, nLayer,
                                                                         LastVariableValue, designSection.ProjectInfo)
                            Case 9 ' Eu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Eu(AppliedToSoil, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 10 ' Kwu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kwu(AppliedToSoil, GeoTable, nLayer,
                                                                              NewSoilMaterial(imove), nLayer,
                                                                              LastVariableValue)
                            Case 11 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(AppliedToSoil, GeoTable, nLayer,
                                                                                  NewSoilMaterial(imove), nLayer,
                                                                                  LastVariableValue)
                            ' Codes 11 and 12 call the same builder with the same arguments, so
                            ' they produce identical text for the same entry and layer.
                            Case 12 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(AppliedToSoil, GeoTable, nLayer,
                                                                                  NewSoilMaterial(imove), nLayer,
                                                                                  LastVariableValue)

                            Case 13 ' PERM
                                StringOutputTemp = VarName & PAR_CHANGEcommand_PERM(GeoTable, nLayer, NewSoilMaterial(imove),
                                                                               LastVariableValue)
                        End Select

                        ' Empty results are never appended. After its first nonempty result a
                        ' layer-targeted entry ends the scan, because every further pass would
                        ' name the same layer again. A soil-targeted entry keeps scanning to reach
                        ' every matching layer.
                        If StringOutputTemp <> "" Then
                            StringOutput &= StringOutputTemp : If AppliedToLayer Then Exit For
                        End If
                    Next
                End If

            Next

        Catch ex As Exception
            ' Any exception in the scan or in a builder, such as a layer number past the end of
            ' the flag array, discards all text already gathered. The caller then gets an empty
            ' string instead of part of the list.
            StringOutput = ""
        End Try
        ' Having no commands and having an empty command list look the same to the caller: both
        ' come back as an empty string.
        If StringOutput <> "" Then Return StringOutput
        Return ""
    End Function
    ''' <summary>
    ''' Γεννήτορας εντολών για την εντολή λεπτομερειών _SOIL, η οποία είναι η CHANGE στο UI
    ''' </summary>
    ''' <param name="NewSoilMaterial">Νέο υλικό</param>
    ''' <param name="SoilLayers">Δείκτες εδαφών ανά στρώση</param>
    Public Function PAR_GenerateSoilChangeCommands(ByRef NewSoilMaterial As List(Of SoilChangeFunctions.SoilChange), ByRef AppliedToSoil As Boolean(,), ByRef GeoTable As BoringHelpers.Boring, ByRef SoilLayers() As Integer, nAct As Integer, nStage As Integer, VarName As String, ByRef LastVariableValue As String, ByRef PileWall As Integer, ByRef designSection As SummaryTableBuilder.DesignSection) As String
        Dim StringOutput As String = ""
        Dim StringOutputTemp As String = ""
        Try


            Dim i, NMove, nLayer As Integer
            ' Dimension 0 of the two-dimensional flag table indexes layers and dimension 1 indexes
            ' entries of NewSoilMaterial. The table needs a column for each entry, and its
            ' dimension 0 bound limits the layer scan.
            Dim MaxRowLayers = AppliedToSoil.GetUpperBound(0)
            NMove = NewSoilMaterial.Count - 1
            If NMove < 0 Then Return ""

            Dim MaxActualGeoLayers = GeoTable.Nlayers
            Dim AppliedToLayer As Boolean = False

            For imove = 0 To NMove
                ' A fresh row is allocated for each entry, so one entry's flags never carry into
                ' the next. Only rows 1 to MaxRowLayers are copied, and element 0 keeps its
                ' default False. Example: while imove = 2, AppliedToSoil(3, 2) becomes
                ' RowLayers(3).
                Dim RowLayers(MaxRowLayers) As Boolean
                For i = 1 To MaxRowLayers
                    RowLayers(i) = AppliedToSoil(i, imove)
                Next

                'Check if soil is capeable with the given wall
                If designSection.UseRightWall Then
                    ' This is the same wall filter as the one-dimensional overload. The row has
                    ' already been copied, so a skipped entry still needs its column in the table.
                    Select Case NewSoilMaterial(imove).AppliedWall
                        Case 0
                        Case 1 'Only Left Wall
                            If PileWall <> 0 Then Continue For
                        Case 2 'Only Right Wall
                            If PileWall <> 1 Then Continue For
                        Case Else

                    End Select
                End If

                If NewSoilMaterial(imove).nACT = nAct Then

                    ' The bound comes from the table's layer dimension, which is also the upper
                    ' bound of RowLayers, so the builders index the same range as in the other
                    ' overload.
                    For Ihyper = 0 To Math.Min(MaxRowLayers, SoilLayers.GetUpperBound(0))
                        If NewSoilMaterial(imove).IsAppliedToLayer Then
                            If NewSoilMaterial(imove).nLayer > MaxActualGeoLayers Then Continue For
                            nLayer = NewSoilMaterial(imove).nLayer
                            AppliedToLayer = True
                        Else
                            If NewSoilMaterial(imove).Soil_Index <> SoilLayers(Ihyper) Then Continue For
                            nLayer = Ihyper + 1
                            AppliedToLayer = False
                        End If

                        StringOutputTemp = ""

                        Select Case NewSoilMaterial(imove).VAR
                            Case 0 ' γ_δ
                                ' The extracted row takes the place of the shared flag array, so
                                ' every flag-reading builder sees only this entry's flags for the
                                ' layer.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gd(RowLayers, GeoTable, nLayer, NewSoilMaterial(imove),
                                                                         nStage, LastVariableValue)
                            Case 1 ' γ_b
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gb(GeoTable, nLayer, NewSoilMaterial(imove), nStage,
                                                                         LastVariableValue)
                            Case 2 ' γ_w
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gw(GeoTable, nLayer, NewSoilMaterial(imove), nStage,
                                                                         LastVariableValue)
                            Case 3 '   c
                                StringOutputTemp = VarName & PAR_CHANGEcommand_COHE(RowLayers, GeoTable, nLayer,
                                                                               NewSoilMaterial(imove), nStage, nLayer,
                                                                               LastVariableValue, designSection.ProjectInfo)
                            Case 4 ' φ
                                StringOutputTemp = VarName & PAR_CHANGEcommand_FR(RowLayers, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 5 '  Ka
                                StringOutputTemp = VarName & PAR_CHANGEcommand_KA(RowLayers, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 6 ' Kp
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kp(RowLayers, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 7 '  STIFAC
                                StringOutputTemp = VarName & PAR_CHANGEcommand_STIFAC(GeoTable, nLayer, NewSoilMaterial(imove),
                                                                             LastVariableValue)

                            Case 8 ' Su
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Su(RowLayers, GeoTable, nLayer,
                                                                         NewSoilMaterial(imove), nStage, nLayer,
                                                                         LastVariableValue, designSection.ProjectInfo)
                            Case 9 ' Eu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Eu(RowLayers, GeoTable, nLayer,
                                                                             NewSoilMaterial(imove), nLayer,
                                                                             LastVariableValue)
                            Case 10 ' Kwu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kwu(RowLayers, GeoTable, nLayer,
                                                                              NewSoilMaterial(imove), nLayer,
                                                                              LastVariableValue)
                            Case 11 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(RowLayers, GeoTable, nLayer,
                                                                                  NewSoilMaterial(imove), nLayer,
                                                                                  LastVariableValue)
                            Case 12 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(RowLayers, GeoTable, nLayer,
                                                                                  NewSoilMaterial(imove), nLayer,
                                                                                  LastVariableValue)

                            Case 13 ' PERM
                                StringOutputTemp = VarName & PAR_CHANGEcommand_PERM(GeoTable, nLayer, NewSoilMaterial(imove),
                                                                               LastVariableValue)
                        End Select

                        ' Same accumulation rule as above: skip empty text, and stop the scan
                        ' after the first text of a layer-targeted entry.
                        If StringOutputTemp <> "" Then
                            StringOutput &= StringOutputTemp : If AppliedToLayer Then Exit For
                        End If
                    Next
                End If

            Next

        Catch ex As Exception
            ' Besides builder failures, an entry index beyond dimension 1 of the table throws
            ' during the row copy. The whole result is then an empty string.
            StringOutput = ""
        End Try
        If StringOutput <> "" Then Return StringOutput
        Return ""
    End Function


    ''' <summary>
    ''' This variant takes a one-dimensional flag array, like the first overload, but locates
    ''' layer-targeted entries through GeoLines. The stored layer number is matched against the
    ''' GeoLines values instead of being used directly. Soil-targeted entries, the wall filter, the
    ''' activation check and the builder dispatch behave as in the first overload.
    ''' </summary>
    Public Function PAR_GenerateSoilChangeCommandsLayerLinesIndex(ByRef NewSoilMaterial As List(Of SoilChangeFunctions.SoilChange), ByRef AppliedToSoil As Boolean(), ByRef GeoTable As BoringHelpers.Boring, ByRef SoilLayers() As Integer, nAct As Integer, nStage As Integer, VarName As String, ByRef LastVariableValue As String, ByRef GeoLines() As Integer, ByRef PileWall As Integer, ByRef designSection As SummaryTableBuilder.DesignSection) As String
        Dim StringOutput As String = ""
        Dim StringOutputTemp As String = ""
        Try


            Dim NMove, nLayer As Integer
            Dim MaxMaterialLayers = AppliedToSoil.GetUpperBound(0)
            NMove = NewSoilMaterial.Count - 1
            If NMove < 0 Then Return ""
            Dim MaxActualGeoLines = GeoLines.GetUpperBound(0)

            Dim AppliedToLayer As Boolean = False

            For imove = 0 To NMove

                'Check if soil is capeable with the given wall
                If designSection.UseRightWall Then
                    Select Case NewSoilMaterial(imove).AppliedWall
                        Case 0
                        Case 1 'Only Left Wall
                            If PileWall <> 0 Then Continue For
                        Case 2 'Only Right Wall
                            If PileWall <> 1 Then Continue For
                        Case Else

                    End Select
                End If

                If NewSoilMaterial(imove).nACT = nAct Then

                    ' GeoLines is read at every Ihyper for layer-targeted entries. It must have at
                    ' least as many elements as this range covers, or the exception empties the
                    ' whole result.
                    For Ihyper = 0 To Math.Min(MaxMaterialLayers, SoilLayers.GetUpperBound(0))

                        If NewSoilMaterial(imove).IsAppliedToLayer Then
                            ' The entry matches the position whose GeoLines value equals its
                            ' nLayer, and the command uses that position plus one, not the stored
                            ' number. Example: GeoLines = {3, 7, 9} with nLayer 7 matches Ihyper 1
                            ' and writes layer 2.
                            If NewSoilMaterial(imove).nLayer <> GeoLines(Ihyper) Then Continue For
                            nLayer = Ihyper + 1
                            AppliedToLayer = True
                        Else
                            ' Soil-targeted entries match on SoilLayers exactly as in the other
                            ' overloads, and several layers may match.
                            If NewSoilMaterial(imove).Soil_Index <> SoilLayers(Ihyper) Then Continue For
                            nLayer = Ihyper + 1
                            AppliedToLayer = False
                        End If

                        StringOutputTemp = ""

                        Select Case NewSoilMaterial(imove).VAR
                            Case 0 ' γ_δ
                                ' The builders are called with the same arguments as in the first
                                ' overload. Only the way nLayer was found differs.
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gd(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nStage, LastVariableValue)
                            Case 1 ' γ_b
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gb(GeoTable, nLayer, NewSoilMaterial(imove), nStage, LastVariableValue)
                            Case 2 ' γ_w
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Gw(GeoTable, nLayer, NewSoilMaterial(imove), nStage, LastVariableValue)
                            Case 3 '   c
                                StringOutputTemp = VarName & PAR_CHANGEcommand_COHE(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nStage, nLayer, LastVariableValue, designSection.ProjectInfo)
                            Case 4 ' φ
                                StringOutputTemp = VarName & PAR_CHANGEcommand_FR(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 5 '  Ka
                                StringOutputTemp = VarName & PAR_CHANGEcommand_KA(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 6 ' Kp
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kp(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 7 '  STIFAC
                                StringOutputTemp = VarName & PAR_CHANGEcommand_STIFAC(GeoTable, nLayer, NewSoilMaterial(imove), LastVariableValue)

                            Case 8 ' Su
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Su(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nStage, nLayer, LastVariableValue, designSection.ProjectInfo)
                            Case 9 ' Eu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Eu(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 10 ' Kwu
                                StringOutputTemp = VarName & PAR_CHANGEcommand_Kwu(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 11 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)
                            Case 12 ' UBEHAVI
                                StringOutputTemp = VarName & PAR_CHANGEcommand_UBEHAVI(AppliedToSoil, GeoTable, nLayer, NewSoilMaterial(imove), nLayer, LastVariableValue)

                            Case 13 ' PERM
                                StringOutputTemp = VarName & PAR_CHANGEcommand_PERM(GeoTable, nLayer, NewSoilMaterial(imove), LastVariableValue)
                        End Select
                        ' In a single-line If, every statement after Then belongs to it. The Exit
                        ' For check therefore runs only when text was produced, matching the block
                        ' form of the other overloads.
                        If StringOutputTemp <> "" Then StringOutput &= StringOutputTemp : If AppliedToLayer Then Exit For
                    Next
                End If

            Next
        Catch ex As Exception
            ' Any failure, including a GeoLines or flag index out of range, discards everything
            ' gathered so far.
            StringOutput = ""
        End Try
        If StringOutput <> "" Then Return StringOutput
        Return ""
    End Function
    ''' <summary>
    ''' Builds one CHANGE SOIL command that sets GD for a layer. LastVariableValue is written
    ''' directly before the layer number with no separator, and the scaled value is followed by the
    ''' fixed fields "-1." and "-1". No line break is appended; the caller's VarName prefix is the
    ''' only text between consecutive commands.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Gd(ByRef AppliedToSoil As Boolean(), ByRef GeoTable As BoringHelpers.Boring, nLayer As Integer, ByRef move As SoilChangeFunctions.SoilChange, nStage As Integer, ByRef LastVariableValue As String) As String
        Dim StringOutput As String = ""

        Dim ConductingLayer = nLayer

        ' The divisor is resource 86 for stages below 2. From stage 2 on it is resource 9 times
        ' the gravity ratio of MaterialTable(1) to MaterialTable(nStage - 1). At stage 2 both
        ' entries are MaterialTable(1), so the ratio is 1 and the divisor is exactly resource 9.
        ' At stage 3, gravities 10 and 5 would double it.
        Dim ToUnitWeightCorrection As Double = BinaryResources.GetDouble(86)
        If nStage >= 2 Then ToUnitWeightCorrection = BinaryResources.GetDouble(9) * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(nStage - 1).Gravity

        ' The entry's value is divided by the stage divisor before writing. Example: VAL 20 with a
        ' divisor of 2 writes 10. CStr uses the current culture, so the decimal separator follows
        ' the machine settings.
        StringOutput &= "CHANGE" & "  " _
                       & "SOIL" & "  " _
                       & LastVariableValue _
                       & CStr(ConductingLayer) & " " _
                       & "GD" & " " _
                       & "ND" & " " _
                       & CStr(move.VAL / ToUnitWeightCorrection) _
                       & " " & "-1." & " " & "-1"

        If StringOutput <> "" Then Return StringOutput
        Return ""
    End Function
    ''' <summary>
    ''' Same command layout and stage divisor as the GD builder, with the GB keyword. It takes no
    ''' flag array, so the only filtering is done by the caller.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Gb(ByRef GeoTable As BoringHelpers.Boring, nLayer As Integer, ByRef move As SoilChangeFunctions.SoilChange, nStage As Integer, ByRef LastVariableValue As String) As String
        Dim StringOutput As String = ""

        Dim ConductingLayer = nLayer

        Dim ToUnitWeightCorrection As Double = BinaryResources.GetDouble(86)
        ' This divisor must stay in step with the GD and GW builders, so all three unit weights at
        ' one stage are scaled alike.
        If nStage >= 2 Then ToUnitWeightCorrection = BinaryResources.GetDouble(9) * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(nStage - 1).Gravity

        StringOutput &= "CHANGE" & "  " _
                       & "SOIL" & "  " _
                       & LastVariableValue _
                       & CStr(ConductingLayer) & " " _
                       & "GB" & " " _
                       & "ND" & " " _
                       & CStr(move.VAL / ToUnitWeightCorrection) _
                       & " " & "-1." & " " & "-1"

        If StringOutput <> "" Then Return StringOutput
        Return ""
    End Function
    ''' <summary>
    ''' Same layout and divisor again, with the GW keyword. It has no flag check, so every matched
    ''' layer receives this command.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Gw(ByRef GeoTable As BoringHelpers.Boring, nLayer As Integer, ByRef move As SoilChangeFunctions.SoilChange, nStage As Integer, ByRef LastVariableValue As String) As String
        Dim StringOutput As String = ""

        Dim ConductingLayer = nLayer

        Dim ToUnitWeightCorrection As Double = BinaryResources.GetDouble(86)
        If nStage >= 2 Then ToUnitWeightCorrection = BinaryResources.GetDouble(9) * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(nStage - 1).Gravity

        ' The format is "CHANGE  SOIL  " followed by LastVariableValue, the layer number, "GW ND",
        ' the scaled value and "-1. -1", with single spaces except the two double spaces after
        ' CHANGE and SOIL.
        StringOutput &= "CHANGE" & "  " _
                       & "SOIL" & "  " _
                       & LastVariableValue _
                       & CStr(ConductingLayer) & " " _
                       & "GW" & " " _
                       & "ND" & " " _
                       & CStr(move.VAL / ToUnitWeightCorrection) _
                       & " " & "-1." & " " & "-1"


        If StringOutput <> "" Then Return StringOutput

        Return ""
    End Function
End Module
