' Manages design sections held in arrays of SummaryTableBuilder.DesignSection, where a section
' with LinkToDesignSection set follows the base section at its LinkIndex. The link helpers check
' or resolve these one-level links, clearing links that point at the section itself, fall out of
' range or point at another linked section, and they find every section that shares a base. Edits
' to a linked section go through the CheckLinkedDS_Limitations functions, which choose the section
' to change and may reset calculated results on the base and its linked sections. Soil code
' choices are written into stages, and new sections are appended as copies, including one linked
' copy per soil code case.
Partial Module MOD_DesignSection
    Public WhatCalledMe As String
    Public UserIsDeletingStagesNow As Boolean
    Public UpdateFormMainNewTabsNow As Boolean
    Public MyProjectFilename As String
    Public ShowLoadsOnDrawing As Boolean = True
    ''' <summary>
    ''' Finds the first section linked to iBase whose stages all use the single soil code CodeIndex
    ''' and CodeCase, and returns its index, or -1 if none match. It also returns -1 at once when
    ''' iBase is itself linked, because only an unlinked base is scanned for sections linked to it.
    ''' Example: sections 2 and 4 are linked to base 0. If section 2 has one stage on another case,
    ''' the scan moves on and returns 4.
    ''' </summary>
    Function ReturnLinkedDSindexWithSameSoilCode(ByRef DS As SummaryTableBuilder.DesignSection(),
                                                 ByRef iBase As Integer,
                                                 ByRef CodeIndex As Integer,
                                                 ByRef CodeCase As Integer) As Integer
        Dim i, j As Integer
        Dim ii As Integer = -1
        Dim nDS As Integer = DS.GetUpperBound(0)

        If DS(iBase).LinkToDesignSection = False Then
            For i = 0 To DS.GetUpperBound(0)
                If i <> iBase Then
                    ' Only sections whose link points at iBase are candidates.
                    If DS(i).LinkToDesignSection = True And DS(i).LinkIndex = iBase Then

                        ' Sections set to multiple codes are never matched. The flag is read from
                        ' the first stage, so a candidate needs at least one stage.
                        If DS(i).Stages(0).UseMultipleCodes = False Then

                            Dim SameCodeB As Boolean = True
                            ' A single stage that does not use a soil code, or that uses another
                            ' index or case, rules the whole section out.
                            For j = 0 To DS(i).Stages.Count - 1
                                If DS(i).Stages(j).SoilCode_Use = False OrElse
                                   DS(i).Stages(j).SoilCode_Index <> CodeIndex OrElse
                                   DS(i).Stages(j).SoilCode_Case <> CodeCase Then
                                    SameCodeB = False
                                    Exit For
                                End If
                            Next
                            If SameCodeB = True Then
                                ' Exit For stops at the first match, so later matching sections
                                ' are never returned.
                                ii = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return ii
    End Function
    ''' <summary>
    ''' Writes a soil code choice into the stages of project section nDES. UseMultipleCodes is set
    ''' on every stage. SoilCode_Use, the index and the case are written only on the current stage,
    ''' or on all stages when n1 is 6. Example: with CurrentStage 2 and n1 1, only stage 2 gets the
    ''' code.
    ''' </summary>
    Sub AnalisysCodeSelection(code1 As Integer, codeCase1 As Integer, n1 As Integer, ByVal useCodeB As Boolean, ByVal useCodeMultB As Boolean, ByRef nDES As Integer)

        Dim ns, StageStart, StageEnd As Integer
        StageStart = MOD_3D_Project.DesignSections(nDES).CurrentStage
        StageEnd = StageStart
        If n1 = 6 Then
            StageStart = 0
            StageEnd = MOD_3D_Project.DesignSections(nDES).Stages.Count - 1
        End If

        ' Any failure, such as nDES or CurrentStage being out of range, is swallowed, and stages
        ' already written keep their new values.
        Try
            ' With multiple codes on, SoilCode_Use is first cleared on every stage. The range loop
            ' below runs afterwards, so useCodeB can switch it back on for the chosen stages.
            For ns = 0 To MOD_3D_Project.DesignSections(nDES).Stages.Count - 1
                MOD_3D_Project.DesignSections(nDES).Stages(ns).UseMultipleCodes = useCodeMultB
                If useCodeMultB = True Then MOD_3D_Project.DesignSections(nDES).Stages(ns).SoilCode_Use = False
            Next
            For ns = StageStart To StageEnd
                MOD_3D_Project.DesignSections(nDES).Stages(ns).SoilCode_Use = useCodeB
                ' When useCodeB is False, the earlier index and case stay on the stage and only
                ' the use flag is turned off.
                If useCodeB Then
                    MOD_3D_Project.DesignSections(nDES).Stages(ns).SoilCode_Index = code1
                    MOD_3D_Project.DesignSections(nDES).Stages(ns).SoilCode_Case = codeCase1
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same rules as the overload above, but works on the section passed in rather than
    ''' on an entry of MOD_3D_Project.DesignSections.
    ''' </summary>
    Sub AnalisysCodeSelection(code1 As Integer, codeCase1 As Integer, n1 As Integer, ByVal useCodeB As Boolean, ByVal useCodeMultB As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)

        Dim ns, StageStart, StageEnd As Integer
        StageStart = DS.CurrentStage
        StageEnd = StageStart
        If n1 = 6 Then
            StageStart = 0
            StageEnd = DS.Stages.Count - 1
        End If

        Try
            For ns = 0 To DS.Stages.Count - 1
                DS.Stages(ns).UseMultipleCodes = useCodeMultB
                If useCodeMultB = True Then DS.Stages(ns).SoilCode_Use = False
            Next
            For ns = StageStart To StageEnd
                DS.Stages(ns).SoilCode_Use = useCodeB
                If useCodeB Then
                    DS.Stages(ns).SoilCode_Index = code1
                    DS.Stages(ns).SoilCode_Case = codeCase1
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Decides which section an edit on DS_Current should land on and resets the results the edit
    ''' invalidates. For a linked section it returns the base index from LinkIndex and sets tempB.
    ''' Otherwise it returns DS_Current and leaves tempB False. LinkWarningAppliesB only picks the
    ''' warning text, and ResetOnlySlopeB is passed on to each reset.
    ''' </summary>
    Function CheckLinkedDS_Limitations(ByRef DS As SummaryTableBuilder.DesignSection(),
                                       ByRef DS_Current As Integer,
                                       ByRef iST As Integer,
                                       ByRef iW As Integer,
                                       ByRef tempB As Boolean,
                                       ByVal CameFromIndex1 As String,
                                       ByRef LinkWarningAppliesB As Boolean,
                                       ByRef ResetOnlySlopeB As Boolean) As Integer

        Dim Child_DS_index, ii As Integer
        ' The caller gets these defaults when the stage check below aborts.
        CheckLinkedDS_Limitations = DS_Current
        tempB = False
        Try
            If DS(DS_Current).LinkToDesignSection = True Then

                Child_DS_index = DS(DS_Current).LinkIndex
                Dim iMax_Child As Integer = DS(Child_DS_index).Stages.Count - 1
                ' Stage iST must exist on the base. Example: a base with 3 stages has iMax_Child
                ' 2, so iST 3 shows the message and throws. The empty Catch then returns
                ' DS_Current with tempB False, and nothing is reset.
                If iST > iMax_Child Then
                    MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                           "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                           "However, you are trying to apply a change to stage " & iST &
                           "that does not exist" & vbCrLf &
                           "at the linked section (max number of stages)= " & iMax_Child,
                           MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New System.Exception
                End If

                ' Show_LinkedWarning is shared with the rest of the program, so answering No also
                ' turns the warning off for later calls.
                If Show_LinkedWarning = True Then
                    If LinkWarningAppliesB = True Then
                        If MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                                  "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                                  "This action will change results on the linked base design section," & vbCrLf &
                                  "and the change will also be applied to the base design section." &
                                  "Would you like to show this warning again?",
                                  MsgBoxStyle.YesNo, "Warning: Change affects another design section") = MsgBoxResult.Yes Then
                            Show_LinkedWarning = True
                        Else
                            Show_LinkedWarning = False
                        End If
                    Else
                        If MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                                  "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                                  "This action will reset results on the linked base design section." & vbCrLf &
                                  "However, the change you are applying will not be applied to the base design section." & vbCrLf &
                                  "Would you like to show this warning again?",
                                       MsgBoxStyle.YesNo, "Warning: Change affects another design section") = MsgBoxResult.Yes Then
                            Show_LinkedWarning = True
                        Else
                            Show_LinkedWarning = False
                        End If
                    End If
                End If

                ' Resets every other section that shares the same base, so none of them keeps
                ' results from before the change.
                For ii = 0 To DS.GetUpperBound(0)
                    If ii <> DS_Current Then
                        If DS(ii).LinkToDesignSection = True Then
                            If DS(ii).LinkIndex = Child_DS_index Then
                                ResetCalculatedDesignSection(DS(ii), ResetOnlySlopeB)
                            End If
                        End If
                    End If
                Next
                ResetCalculatedDesignSection(DS(DS_Current), ResetOnlySlopeB) 'This must be immediately after the section above, since DS_Current can be the same as child's index
                ' The base is reset last and its index is returned, so the caller applies the
                ' change to the base.
                ResetCalculatedDesignSection(DS(Child_DS_index), ResetOnlySlopeB)
                CheckLinkedDS_Limitations = Child_DS_index
                tempB = True
            Else
                ' In the unlinked case DS_Current acts as the base, so every section linked to it
                ' is reset along with it, and tempB stays False.
                For ii = 0 To DS.GetUpperBound(0)
                    If ii <> DS_Current Then
                        If DS(ii).LinkToDesignSection = True Then
                            If DS(ii).LinkIndex = DS_Current Then
                                ResetCalculatedDesignSection(DS(ii), ResetOnlySlopeB)
                            End If
                        End If
                    End If
                Next
                ResetCalculatedDesignSection(DS(DS_Current), ResetOnlySlopeB) 'This must be immediately after the section above, since DS_Current can be the same as child's index

            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Chooses the target section only and resets nothing. When ShowWarningsB is True, the user is
    ''' told to edit the base directly, and DS_Current is returned with tempB False. Otherwise the
    ''' base index is returned with tempB True. An unlinked section returns DS_Current with tempB
    ''' False.
    ''' </summary>
    Function CheckLinkedDS_Limitations(ByRef DS As SummaryTableBuilder.DesignSection(),
                                       ByRef DS_Current As Integer,
                                       ByRef iST As Integer,
                                       ByRef iW As Integer,
                                       ByRef tempB As Boolean,
                                       ByRef ShowWarningsB As Boolean,
                                       ByVal CameFromIndex1 As String,
                                       ByRef NotUsedParameter1 As Boolean) As Integer


        Dim Child_DS_index As Integer
        CheckLinkedDS_Limitations = DS_Current
        tempB = False
        Try
            If DS(DS_Current).LinkToDesignSection = True Then

                Child_DS_index = DS(DS_Current).LinkIndex
                Dim iMax_Child As Integer = DS(Child_DS_index).Stages.Count - 1
                ' Uses the same stage check as the overload above: a stage missing on the base
                ' aborts the call, and DS_Current is returned.
                If iST > iMax_Child Then
                    MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                           "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                           "However, you are trying to apply a change to stage " & iST &
                           "that does not exist" & vbCrLf &
                           "at the linked section (max number of stages)= " & iMax_Child,
                           MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New System.Exception
                End If

                If ShowWarningsB = True Then
                    MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                           "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                           "To apply this change you have to edit the linked base design section directly." & vbCrLf,
                                 MsgBoxStyle.OkOnly, "Warning: Action limited to Base Design Section Only")

                Else
                    CheckLinkedDS_Limitations = Child_DS_index
                    tempB = True
                End If
            End If

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Makes the same decision as the CheckLinkedDS_Limitations overload that takes ShowWarningsB,
    ''' but without that overload's last argument.
    ''' </summary>
    Function CheckLinkedDS_Limitations_Simple(ByRef DS As SummaryTableBuilder.DesignSection(),
                                              ByRef DS_Current As Integer,
                                              ByRef iST As Integer,
                                              ByRef iW As Integer,
                                              ByRef tempB As Boolean,
                                              ByRef ShowWarningsB As Boolean,
                                              ByVal CameFromIndex1 As String) As Integer

        Dim Child_DS_index As Integer
        CheckLinkedDS_Limitations_Simple = DS_Current
        tempB = False
        Try
            If DS(DS_Current).LinkToDesignSection = True Then

                Child_DS_index = DS(DS_Current).LinkIndex
                Dim iMax_Child As Integer = DS(Child_DS_index).Stages.Count - 1
                If iST > iMax_Child Then
                    MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                           "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                           "However, you are trying to apply a change to stage " & iST &
                           "that does not exist" & vbCrLf &
                           "at the linked section (max number of stages)= " & iMax_Child,
                           MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New System.Exception
                End If

                If ShowWarningsB = True Then
                    MsgBox("This design section: " & DS(DS_Current).Name & vbCrLf &
                           "is linked to design section: " & DS(Child_DS_index).Name & vbCrLf &
                           "To apply this change you have to edit the linked base design section directly." & vbCrLf,
                                 MsgBoxStyle.OkOnly, "Warning: Action limited to Base Design Section Only")

                Else
                    CheckLinkedDS_Limitations_Simple = Child_DS_index
                    tempB = True
                End If
            End If

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Returns True when DSindex is unlinked or its link is broken, and False only for a valid link
    ''' to an unlinked base. Broken links are repaired in place. A link to itself or out of range
    ''' sets LinkIndex to 0, and a link to a section that is itself linked sets it to -1. Example:
    ''' section 3 linked to 1, while 1 links to 0, is cleared with LinkIndex -1 and returns True.
    ''' </summary>
    Function CheckDSisParent(
                             ByRef DS As SummaryTableBuilder.DesignSection(),
                             ByRef DSindex As Integer) As Boolean

        CheckDSisParent = True
        ' An error, such as DSindex being out of range, leaves the result True.
        Try
            If DS(DSindex).LinkToDesignSection = True Then
                Dim ChildIndex As Integer = DS(DSindex).LinkIndex
                If ChildIndex = DSindex Then
                    DS(DSindex).LinkToDesignSection = False
                    DS(DSindex).LinkIndex = 0
                    Exit Function
                Else
                    ' The range is checked before the ElseIf reads DS(ChildIndex), so an
                    ' out-of-range index never reaches the array.
                    If ChildIndex > DS.GetUpperBound(0) Or ChildIndex < 0 Then
                        DS(DSindex).LinkToDesignSection = False
                        DS(DSindex).LinkIndex = 0
                        Exit Function
                    ElseIf DS(ChildIndex).LinkToDesignSection = True Then
                        DS(DSindex).LinkToDesignSection = False
                        DS(DSindex).LinkIndex = -1
                        Exit Function
                    End If
                End If
                ' Reached only for a valid one-level link.
                CheckDSisParent = False

            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Returns the base section for DSindex. That is LinkIndex when it is in range, differs from
    ''' DSindex and points at an unlinked section; otherwise it is DSindex. Invalid links have
    ''' LinkToDesignSection cleared, but LinkIndex is left as it was. There is no Try here, so an
    ''' out-of-range DSindex raises an error to the caller.
    ''' </summary>
    Function GetMyDSparent(
                             ByRef DS As SummaryTableBuilder.DesignSection(),
                             ByRef DSindex As Integer) As Integer

        GetMyDSparent = DSindex
        If DS(DSindex).LinkToDesignSection = True Then
            Dim ChildIndex As Integer = DS(DSindex).LinkIndex
            ' Checking the range first keeps the later DS(ChildIndex) read inside the array.
            If ChildIndex > DS.GetUpperBound(0) Or ChildIndex < 0 Then
                DS(DSindex).LinkToDesignSection = False
            ElseIf ChildIndex = DSindex Then
                DS(DSindex).LinkToDesignSection = False
            ElseIf DS(ChildIndex).LinkToDesignSection = True Then
                DS(DSindex).LinkToDesignSection = False
            Else
                GetMyDSparent = ChildIndex
            End If
        End If

    End Function
    ''' <summary>
    ''' With ResetAll, the flags are cleared on every stage and the unqualified IsCalculated is also
    ''' set to False. Otherwise only stage MyN changes, so MyN must be a valid index.
    ''' </summary>
    Sub ResetCalculated(ByRef MyST As StageListHelpers.StageSettings(), MyN As Integer, ResetAll As Boolean)
        Dim ii As Integer
        If ResetAll = True Then
            IsCalculated = False
            For ii = 0 To MyST.GetUpperBound(0)
                MyST(ii).IsCalculated = False
                MyST(ii).SpringIsCalculated = False
                MyST(ii).UseReferenceFactors = False
            Next
        Else
            MyST(MyN).IsCalculated = False
            MyST(MyN).SpringIsCalculated = False
            MyST(MyN).UseReferenceFactors = False
        End If
    End Sub


    ''' <summary>
    ''' Marks one section and its stages as not calculated, and resizes each anchor's ResultsExist
    ''' to match the stage count.
    ''' </summary>
    Sub ResetCalculatedDesignSection(ByRef DS As SummaryTableBuilder.DesignSection, ByRef ResetOnlySlopeB As Boolean)

        Dim nst As Integer = DS.Stages.Count - 1
        ' Nstages holds the last stage index, not the count: 4 stages give 3.
        DS.Nstages = nst
        Try
            DS.IsCalculated = False
            SummaryTableBuilder.ResetCalculated(DS.Stages, 0, True)
        Catch ex As Exception
        End Try
        ' This is a separate Try, so anchors are still resized when the stage reset fails.
        Try
            If DS.Anchors3 IsNot Nothing Then
                For j1 As Integer = 0 To DS.Anchors3.Count - 1
                    ' ReDim without Preserve makes a fresh array with indexes 0 to nst and drops
                    ' the earlier values.
                    ReDim DS.Anchors3(j1).MyRes.ResultsExist(nst)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Resets every section with ResetOnlySlopeB False. An exception ends the loop, so later
    ''' sections are left untouched.
    ''' </summary>
    Sub ResetCalculatedDesignSection(ByVal DS As SummaryTableBuilder.DesignSection())
        Try
            Dim ii As Integer
            For ii = 0 To DS.GetUpperBound(0)
                ResetCalculatedDesignSection(DS(ii), False)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resolves nDES to its base with GetMyDSparent, which may clear a broken link, then collects
    ''' every project section linked to that base, including nDES when nDES is linked. Example:
    ''' sections 1 and 3 link to 0 and nDES is 3, so the table becomes {1, 3}. The table stays
    ''' Nothing when no section matches, and an error leaves whatever was collected so far.
    ''' </summary>
    Sub FindAllChildrenIndexes(ByRef ChildrenIndexTable() As Integer, nDES As Integer)
        '  This Sub finds all the children of BaseDS and stores index in ChildrenIndexTable

        On Error GoTo L0

        ChildrenIndexTable = Nothing
        Dim ubDES As Integer = MOD_3D_Project.DesignSections.GetUpperBound(0)
        Dim i As Integer
        Dim iii As Integer = -1
        Dim MainDS As Integer = GetMyDSparent(MOD_3D_Project.DesignSections(), nDES)
        For i = 0 To ubDES
            If MOD_3D_Project.DesignSections(i).LinkToDesignSection = True And MOD_3D_Project.DesignSections(i).LinkIndex = MainDS Then
                iii = iii + 1
                ' The table grows by one entry per match, and ReDim Preserve keeps the earlier
                ' entries.
                ReDim Preserve ChildrenIndexTable(iii)
                ChildrenIndexTable(iii) = i
            End If
        Next
L0:
    End Sub

    ''' <summary>
    ''' FindAllChildrenIndexes takes its indexes from MOD_3D_Project.DesignSections, but they are
    ''' used on DS, so DS is expected to be that same array. nSection is reset first. Then each
    ''' section linked to its base is reset, overwritten from the base with Copy_DesignSection, and
    ''' has its plate positions updated.
    ''' </summary>
    Sub ExamineAllLinks(ByRef nSection As Integer, ByRef DS As SummaryTableBuilder.DesignSection())
        '  when MainDS is changed this updates all children sections

        If DS IsNot Nothing Then

            Dim ChildrenIndexTable() As Integer = Nothing
            FindAllChildrenIndexes(ChildrenIndexTable, nSection)

            Dim MainDS As Integer = GetMyDSparent(DS, nSection)

            ' nSection is reset even when nothing links to it, because this happens before the
            ' early exit below.
            ResetCalculatedDesignSection(DS(nSection), False)

            If ChildrenIndexTable Is Nothing Then Exit Sub
            Dim iichild, ii As Integer

            For iichild = 0 To ChildrenIndexTable.GetUpperBound(0)
                ' Each section has its own Try, so one failed copy does not stop the rest.
                Try
                    ii = ChildrenIndexTable(iichild)
                    ResetCalculatedDesignSection(DS(ii), False)
                    Copy_DesignSection(DS(MainDS), DS(ii), True, True, True, True, True, True, False, False, False, False)
                    DS(ii).UpdateAllPlatePositions(True)
                Catch ex As Exception
                End Try
            Next


        End If
    End Sub


    ''' <summary>
    ''' The loop bound comes from MOD_3D_Project.DesignSections while the entries come from DS, so
    ''' DS needs at least as many entries.
    ''' </summary>
    Sub ResetALLDesignSections(ByRef DS As SummaryTableBuilder.DesignSection())
        Dim ii As Integer
        For ii = 0 To MOD_3D_Project.DesignSections.GetUpperBound(0)
            ResetCalculatedDesignSection(DS(ii), False)
        Next
    End Sub


    ''' <summary>
    ''' Makes one new section for each case of soil code column CodeIndex. Each new section is a
    ''' copy of nDES with that case applied to every stage and a link back to nDES. A linked nDES is
    ''' refused with a message, and the thrown exception is swallowed, so nothing is added.
    ''' </summary>
    Sub GenerateAllSoilCodeCases(ByRef DS As SummaryTableBuilder.DesignSection(), ByRef nDES As Integer, ByRef CodeIndex As Integer)
        Dim i, n As Integer
        Dim n0 As Integer = nDES
        Try
            If DS(nDES).LinkToDesignSection = True Then
                MsgBox("Section is linked to design section " & DS(nDES).LinkIndex & ":" & DS(DS(nDES).LinkIndex).Name & vbCrLf &
                       "Please select a non-linked section to perform this operation.", MsgBoxStyle.OkOnly, "Warning: Cannot Perform Operation")
                Throw New System.Exception
            End If

            For i = 0 To SoilCodeDefaults.Columns(CodeIndex).Cases.Count - 1
                ' ADD_DesignSection always appends at the end, so n is taken from the upper bound
                ' before each call. For example, sections 0 to 5 with three cases give new
                ' sections 6, 7 and 8.
                n = MOD_3D_Project.DesignSections.GetUpperBound(0) + 1
                ADD_DesignSection(MOD_3D_Project.DesignSections(), nDES, True)
                ' nDES is set back to its starting value after each call, so every copy comes
                ' from, and links to, the same section.
                nDES = n0
                ' Passing n1 as 6 applies the case to all stages of the new section n, with
                ' useCodeB True and multiple codes off.
                MOD_DesignSection.AnalisysCodeSelection(CodeIndex, i, 6, True, False, n)
                nDES = n0
                ' Example: nDES 2 gives names of the form 2: column name: case name.
                DS(n).Name = nDES & ": " & SoilCodeDefaults.Columns(CodeIndex).Name & ": " & SoilCodeDefaults.Columns(CodeIndex).Cases(i).Name
                DS(n).BoringIndex = DS(n).BoringIndex
                ' Linking to nDES makes the new section follow it in the link helpers above.
                DS(n).LinkToDesignSection = True
                DS(n).LinkIndex = nDES
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends a copy of the current last section. ReDim Preserve places a new, longer array into
    ''' the caller's variable. Example: upper bound 4 gives a new index 5, copied from section 4 and
    ''' named New Section 5. Errors show the exception text in a message box.
    ''' </summary>
    Sub ADD_DesignSection(ByRef DS As SummaryTableBuilder.DesignSection(), ByRef CopyLoadCombsB As Boolean)

        Try
            Dim nDS As Integer = DS.GetUpperBound(0)

            ReDim Preserve DS(nDS + 1)
            nDS = nDS + 1
            Dim name1 As String = "New Section " & nDS

            Copy_DesignSection(DS(nDS - 1), DS(nDS), True, True, True, True, True, True, True, True, CopyLoadCombsB, True)
            DS(nDS).Name = name1
            DS(nDS).IncludeInReport = True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR ADDING DESIGN SECTION")
        End Try
    End Sub
    ''' <summary>
    ''' Appends a copy of section nDES instead of the last one. Example: nDES 2 and upper bound 4
    ''' give section 5, named New Section 5 copied from 2.
    ''' </summary>
    Sub ADD_DesignSection(ByRef DS As SummaryTableBuilder.DesignSection(), nDES As Integer, ByRef CopyLoadCombsB As Boolean)

        Try
            Dim nDS As Integer = DS.GetUpperBound(0)

            ReDim Preserve DS(nDS + 1)
            nDS = nDS + 1
            Dim name1 As String = "New Section " & nDS

            Copy_DesignSection(DS(nDES), DS(nDS), True, True, True, True, True, True, True, True, CopyLoadCombsB, True)
            DS(nDS).Name = "New Section " & nDS & " copied from " & nDES
            DS(nDS).IncludeInReport = True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR ADDING DESIGN SECTION")
        End Try
    End Sub
End Module
