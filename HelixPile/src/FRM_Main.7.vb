Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for any of the listed pile-code buttons, and reads the chosen code from the sender's
    ''' SelectedIndex. A sender without that member throws into the outer Catch, and nothing
    ''' changes. For each case of the code that is not marked slope-only, it creates or reuses a
    ''' design section copied from the current one, runs the code's analysis selection on it, names
    ''' it and links it back to the current section. It then optionally pushes the code's general
    ''' mode to all sections and rebuilds the section list, tree and tabs.
    ''' </summary>
    Private Sub BTN_SCODES_GEN_EUR07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScodesGenEur07Button.Click, ScodesGenEur07ToggleButton.Click, ScodesGenEur07ButtonTwo.Click, ScodesGenEur07ButtonThree.Click, ScodesGenEur07ButtonFour.Click, ScodesGenEur07ButtonFive.Click, ScodesGenEur07Button2.Click, ScodesGenEur07SecondButton.Click, ScodesGenEur07ThirdButton.Click, ScodesGenEur07Button3.Click, ScodesGenEur07SecondButton2.Click, ScodesGenButton.Click, ScodesGenAltButton.Click, ScodesGenThirdButton.Click, ScodesGenFourthButton.Click, ScodesGenFifthButton.Click, ScodesGenSixthButton.Click
        Dim index2Cases() As Integer = Nothing
        Dim codeOK() As Boolean = Nothing
        Dim aKinks() As Integer = Nothing
        Dim i As Integer
        Dim indexColumn As Integer
        Dim caseIndex As Integer
        ' The selected load case doubles as the index of the current design section. linkColumn
        ' keeps that value so currentSection can be set back to it around each analysis selection
        ' call.
        Dim currentSection As Integer = UnitConversions.SelectedLoadCase
        Dim linkColumn As Integer = currentSection
        ' Captured before any section is added, so it marks the last section that existed when the
        ' handler started.
        Dim upperBound As Integer = CountryLookup.Project3D.DesignSections.GetUpperBound(0)
        Try
            Dim pileCode As Integer
            pileCode = CInt(sender.SelectedIndex)
            Try
                ' A section linked to another one must be unlinked by the user before settings are
                ' assigned. The message names the target section by its LinkIndex and Name.
                If CountryLookup.Project3D.DesignSections(currentSection).LinkToDesignSection = True Then
                    Dim msg2 As String = "'The current design section is linked with DS no: " & CStr(CountryLookup.Project3D.DesignSections(currentSection).LinkIndex) & ": '" & CountryLookup.Project3D.DesignSections(CountryLookup.Project3D.DesignSections(currentSection).LinkIndex).Name & "'"
                    msg2 = msg2 & vbLf & "Please unlink the design section before assigning analysis settings..."
                    MsgBox(msg2, MsgBoxStyle.OkOnly, "Error assigning settings...")
                    Throw New Exception
                End If

            Catch ex As Exception
            End Try

            ' The name lookup here throws when LinkIndex does not address an existing section. The
            ' Catch then reports it and clears the link (LinkToDesignSection False, LinkIndex 0)
            ' so the loop below can proceed.
            Try
                If CountryLookup.Project3D.DesignSections(currentSection).LinkToDesignSection = True Then
                    Dim msg As String = "'The current design section is linked with DS no: " & CStr(CountryLookup.Project3D.DesignSections(currentSection).LinkIndex) & ": '" & CountryLookup.Project3D.DesignSections(CountryLookup.Project3D.DesignSections(currentSection).LinkIndex).Name & "'"
                    msg = msg & vbLf & "Please unlink the design section before assigning analysis settings..."
                End If
            Catch ex As Exception
                Dim msg As String = "'The current design section is linked with Design Section no:" & CStr(CountryLookup.Project3D.DesignSections(currentSection).LinkIndex) & "'"
                msg = msg & vbLf & "Unlinking Design Section..."
                MsgBox(msg, MsgBoxStyle.OkOnly, "Error assigning settings...")
                CountryLookup.Project3D.DesignSections(currentSection).LinkToDesignSection = False
                CountryLookup.Project3D.DesignSections(currentSection).LinkIndex = 0
            End Try


            ' caseIndex counts the cases processed below. It starts at -1 so that the first
            ' processed case gets slot 0 of the parallel arrays.
            caseIndex = -1
            Dim lastStage As Integer
            ' Cases is read as a zero-based list, so lastStage is the index of the code's last
            ' case.
            lastStage = SoilCodeDefaults.Columns(pileCode).Cases.Count - 1
            ' Only the first case's RiskBasedMethodForPileCapacity decides whether risk settings
            ' apply. A positive value is copied into the risk settings of the current section's
            ' stages, and the ribbon is then refreshed from that section's current stage.
            If SoilCodeDefaults.Columns(pileCode).Cases(0).RiskBasedMethodForPileCapacity > 0 Then
                Dim msg As String = "Do you want to assign to all Design Sections these risk assessment settings\n that correspond to the Current Pile Code?"
                If MsgBox(msg, MsgBoxStyle.YesNo, UnitConversions.AppTitle & " Pile code settings") = vbYes Then
                    Dim riskSettings As New FRM_RiskSettings(CountryLookup.Project3D.DesignSections(currentSection), 0)
                End If
                For k As Integer = 0 To CountryLookup.Project3D.DesignSections(currentSection).GetNumberOfStages()
                    CountryLookup.Project3D.DesignSections(currentSection).Stages(k).GeneralInfo.RiskSettings.RiskMethod = SoilCodeDefaults.Columns(pileCode).Cases(0).RiskBasedMethodForPileCapacity
                Next
                Call UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(currentSection), CountryLookup.Project3D.DesignSections(currentSection).Stages(CountryLookup.Project3D.DesignSections(currentSection).CurrentStage))
            End If
            For i = 0 To lastStage

                ' Slope-only cases get no design section here, so they take no slot in
                ' index2Cases, codeOK or aKinks.
                If SoilCodeDefaults.Columns(pileCode).Cases(i).UseOnlyInSlope = False Then
                    ' # (1° Φάση) Πριν από τον υπολογισμό δημιουργούμε το DS που θα χρησιμοποιηθεί για τις παραμέτρους που σχετίζονται με την άντληση των αποτελεσμάτων υπολογισμού

                    indexColumn = upperBound + 1 + i
                    Dim templink As Integer = -1

                    ' ReturnLinkedDSindexWithSameSoilCode is given the selected section, the code
                    ' and the case. A negative result means no section exists yet for this code
                    ' and case, as on the first press of a code.
                    templink = SummaryTableBuilder.ReturnLinkedDSindexWithSameSoilCode(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase, pileCode, i)
                    Dim indexColumn2 As Integer = indexColumn
                    ' A new section is appended as a copy of the current one and takes the new
                    ' upper bound; with sections 0 to 3, the first added case becomes index 4.
                    ' Copying the report status is best-effort, and a failure there is ignored.
                    If templink < 0 Then
                        SummaryTableBuilder.ADD_DesignSection(CountryLookup.Project3D.DesignSections, currentSection, True)
                        indexColumn2 = CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                        Try
                            CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CopyReportStatusToDS(CountryLookup.Project3D.DesignSections(indexColumn2))
                        Catch ex As Exception

                        End Try

                    Else
                        ' An existing section for this case is refreshed instead. The copy flags
                        ' pass the first six groups of data from the selected section and leave
                        ' the last four untouched.
                        indexColumn = templink

                        SummaryTableBuilder.Copy_DesignSection(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase), CountryLookup.Project3D.DesignSections(indexColumn),
                                True, True, True, True, True, True, False, False, False, False)

                    End If
                    ' currentSection is set back to linkColumn on both sides of the call, so the
                    ' name and LinkIndex written below use the section the handler started from.
                    currentSection = linkColumn
                    Call SummaryTableBuilder.AnalisysCodeSelection(pileCode, i, 6, True, False, indexColumn2)
                    currentSection = linkColumn

                    caseIndex = caseIndex + 1
                    ' The three arrays grow together by one slot per processed case and share its
                    ' index: the target section, whether the case is tied to a specific slope
                    ' case, and that slope case. With case 0 slope-only, cases 1 and 2 land in
                    ' slots 0 and 1.
                    ReDim Preserve index2Cases(caseIndex)
                    ReDim Preserve codeOK(caseIndex)
                    ReDim Preserve aKinks(caseIndex)

                    index2Cases(caseIndex) = indexColumn2
                    codeOK(caseIndex) = SoilCodeDefaults.Columns(pileCode).Cases(i).LinkCaseToSpecificSlopeCase
                    aKinks(caseIndex) = SoilCodeDefaults.Columns(pileCode).Cases(i).SlopeLinkCase

                    ' The name joins the starting section number, the code name and the case name
                    ' with underscores; for section 2 this gives 2_CodeA_Case1.
                    CountryLookup.Project3D.DesignSections(indexColumn2).Name = CStr(currentSection) & "_" & SoilCodeDefaults.Columns(pileCode).Name & "_" & SoilCodeDefaults.Columns(pileCode).Cases(i).Name

                    CountryLookup.Project3D.DesignSections(indexColumn2).BoringIndex = CountryLookup.Project3D.DesignSections(indexColumn2).BoringIndex
                    ' The new or refreshed section is marked as linked to the starting section, so
                    ' the check at the top of this handler refuses to assign settings to it
                    ' directly.
                    CountryLookup.Project3D.DesignSections(indexColumn2).LinkToDesignSection = True
                    CountryLookup.Project3D.DesignSections(indexColumn2).LinkIndex = currentSection

                End If
            Next
            ' Runs only when the code has a general mode and at least one case produced a section.
            ' i is reused here to hold the mode index.
            If SoilCodeDefaults.Columns(pileCode).HasGeneralCodeMode = True And caseIndex >= 0 Then
                i = SoilCodeDefaults.Columns(pileCode).GeneralCodeMode
                Dim msg As String = ""
                msg = "Do you want to assign the selected general loading mode to the new DS? (so as to match the geometrical module settings)"
                msg = msg & vbLf & "DS: ."

                ' With StageCount 1, the shorter question replaces the default text.
                If UnitConversions.StageCount = 1 Then
                    msg = "Do you want to assign general geo-loading code mode to the section?"
                    msg = msg & vbLf & "DS: ."
                End If
                ' The code mode checks a design section together with the prompt text, and only a
                ' True result leads to the Yes/No question.
                If SoilCodeDefaults.CodeModes(i).ExamineDSconsistentWithCodeMode(CountryLookup.Project3D.DesignSections(caseIndex), msg) = True Then
                    Dim title As String
                    title = "Law assignment verifaction..."
                    If UnitConversions.StageCount = 1 Then
                        title = "Geo-loading general code settings..."
                    End If
                    If MsgBox(msg, MsgBoxStyle.YesNo, title) = vbYes Then
                        Dim tempVal As Integer = -1
                        ' On Yes, the general mode's structural settings are passed to every
                        ' design section, and each one's calculated results are reset.
                        For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                            CountryLookup.Project3D.DesignSections(i).PassStructuralCodeSettingsToDS(SoilCodeDefaults.Columns(pileCode).GeneralCodeMode, True, tempVal, CountryLookup.Project3D)
                            SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(i), False)
                        Next
                    End If
                End If
            End If
            ' The tab and view caches are emptied before the list, tree and tabs are rebuilt from
            ' the design sections. Each rebuild step sits in its own Try, so one failure does not
            ' stop the rest.
            Try
                tabFormHash.Clear()
                DesignSectionTabs.TabPages.Clear()
                tabFormHashPlan.Clear()
                tabFormHash3D.Clear()
            Catch ex As Exception

            End Try

            Try
                Call Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
            Catch ex As Exception

            End Try
            Try
                ' The ribbon controls are refreshed from section 0, stage 0.
                Call UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(0), CountryLookup.Project3D.DesignSections(0).Stages(0))

            Catch ex As Exception

            End Try


            Try
                Call SummaryTableBuilder.Update_TreeALL(SectionTree, True, 0, False)
            Catch ex As Exception

            End Try

            Try

                DesignSectionTabs.TabPages.Clear()

            Catch ex As Exception

            End Try

            Try
                ' The loop runs once and opens a view tab only for the starting section.
                For index As Integer = currentSection To currentSection
                    newDesignSectionView(index)

                Next
            Catch ex As Exception

            End Try

            Try

                ' The selected load case is set back to the starting section, while the list
                ' selection moves to its first item.
                UnitConversions.SelectedLoadCase = currentSection
                DesignSectionList.SelectedIndices.Clear()
                DesignSectionList.SelectedIndices.Add(0)
            Catch ex As Exception

            End Try


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Opens a tab holding a FormMainNew view of the selected section, titled with the section's
    ''' name. The page becomes the active tab and is stored in tabFormHash keyed by the page, so the
    ''' view can be found from its tab.
    ''' </summary>
    Private Sub newDesignSectionView()
        Try
            '' Set designSection view
            Dim tempView As FormMainNew = New FormMainNew(UnitConversions.SelectedLoadCase)
            Dim Page As TabPage = New TabPage(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Name)
            Page.Controls.Add(tempView)

            Me.DesignSectionTabs.TabPages.Add(Page)
            Me.DesignSectionTabs.SelectTab(Page)
            tempView.Dock = DockStyle.Fill
            tempView.Refresh()
            tabFormHash.Add(Page, tempView)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like the overload above but for section a instead of the selected one. AddNewViewForDS
    ''' calls it after finding no tab with the section's name.
    ''' </summary>
    Private Sub newDesignSectionView(ByVal a As Integer)
        Try
            '' Set designSection view
            Dim tempView As FormMainNew = New FormMainNew(a)
            Dim Page As TabPage = New TabPage(CountryLookup.Project3D.DesignSections(a).Name)
            Page.Controls.Add(tempView)

            Me.DesignSectionTabs.TabPages.Add(Page)
            Me.DesignSectionTabs.SelectTab(Page)
            tempView.Dock = DockStyle.Fill
            tempView.Refresh()
            tabFormHash.Add(Page, tempView)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each list item k gets an icon index. A calculated section shows the icon numbered by its
    ''' StageCount (3 stages give icon 3). An uncalculated section, or a list item past the last
    ''' section, shows icon 0.
    ''' </summary>
    Public Sub updateSectionListImages()
        Try
            For k As Integer = 0 To Me.DesignSectionList.Items.Count - 1
                If k <= CountryLookup.Project3D.DesignSections.GetUpperBound(0) Then
                    If CountryLookup.Project3D.DesignSections(k).IsCalculated = True Then
                        DesignSectionList.Items(k).ImageIndex = CountryLookup.Project3D.DesignSections(k).StageCount
                    Else
                        DesignSectionList.Items(k).ImageIndex = 0
                    End If
                Else
                    DesignSectionList.Items(k).ImageIndex = 0
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
