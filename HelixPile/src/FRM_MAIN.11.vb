Imports System.Data.OleDb
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Numerics
Imports System.Text.Json
Imports DeepEx
Imports HelixPile.vb_LibraryAndMathNet

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler for AxialCheckToggle. It writes the toggle's pressed state into
    ''' UseMobAxialForSTRcheckAxial for a range of stages of the parent design section. By default
    ''' that range is the current stage only; it widens when the user's reply matches
    ''' BinaryResources.GetInt(17). ExamineAllLinks, refreshViews and Invalidate sit outside the
    ''' outer Try, so they run even when an earlier step threw.
    ''' </summary>
    Private Sub CHK_UseMobAxialSTR_Click(sender As Object, e As EventArgs) Handles AxialCheckToggle.Click
        Dim parentSectionIndex As Integer
        Dim childSectionIndex As Integer
        Dim UseMobAxialsForSTR As Boolean
        Dim d As String
        Dim A As String
        Dim it, c As Integer
        Dim ApplyToAll As Boolean = False
        Try

            'update parent Stage properties based on current selectedSection
            parentSectionIndex = UnitConversions.SelectedLoadCase
            ' Stage data is written on the parent section returned by GetMyDSparent, while the
            ' stage index is read from the selected section itself. The two differ when the
            ' selected section is a child.
            parentSectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, parentSectionIndex)
            childSectionIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' The pressed state is captured before the message box, so the value written is the
            ' one the toggle had when it was clicked.
            UseMobAxialsForSTR = AxialCheckToggle.Pressed

            d = TextDecoder.Decode("", 62183)
            A = UnitConversions.AppTitle & TextDecoder.Decode("", 60751)
            ' Prompt text and title depend on UnitConversions.StageCount. The button set passed to
            ' MsgBox comes from BinaryResources.GetInt(15), and the reply is kept in c.
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then A = UnitConversions.AppTitle & TextDecoder.Decode("", 58229) : d = TextDecoder.Decode("", 61166)
            c = MsgBox(d, BinaryResources.GetInt(15), A)
            If c = BinaryResources.GetInt(17) Then ApplyToAll = BinaryResources.GetInt(0)

            ' startIndex and bb start equal, so without ApplyToAll the loop below touches only the
            ' current stage.
            Dim startIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim bb As Integer = startIndex
            If ApplyToAll Then
                startIndex = BinaryResources.GetInt(1)
                ' The upper bound is derived from the parent's Stages.Count, not the selected
                ' section's, because the writes go to the parent.
                bb = CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages.Count - BinaryResources.GetInt(0)

            End If

            'write it
            Try
                ' An index outside Stages throws inside this inner Try. Stages already written
                ' keep the new value and later ones stay unchanged.
                For it = startIndex To bb Step BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages(it).GeneralInfo.UseMobAxialForSTRcheckAxial = UseMobAxialsForSTR
                Next
            Catch ex As Exception

            End Try

            'update TreeView
            Try
                ' The tree refresh has its own Try, so its failure is swallowed here without
                ' reaching the outer handler.
                SummaryTableBuilder.Update_GenTreeStageAssumptions(parentSectionIndex, childSectionIndex, CountryLookup.Project3D.DesignSections, SectionTree)

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' parentSectionIndex keeps whatever was assigned before any failure (0 if nothing was). An
        ' exception from ExamineAllLinks is not caught in this handler.
        SummaryTableBuilder.ExamineAllLinks(parentSectionIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Handles both Validated and LostFocus. It parses the text, returns early if the value matches
    ''' the stored FS_TiebackSTR, then clamps, prompts and writes the value to one stage or to a
    ''' range of the parent's stages.
    ''' </summary>
    Private Sub TXT_TB_FS_STR_Validated(a As Object, b As EventArgs) Handles FsStrTextBox.Validated, FsStrTextBox.LostFocus
        Dim parentSectionIndex As Integer
        Dim childSectionIndex As Integer
        Dim c As Integer
        Try
            'update parent and child Stage properties based on current selectedSection
            parentSectionIndex = UnitConversions.SelectedLoadCase
            parentSectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, parentSectionIndex)
            childSectionIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

            ' CDbl throws on non-numeric text. The outer Catch then restores the box from the
            ' stored FS of the current stage, or from BinaryResources.GetDouble(111) if that
            ' lookup also fails.
            Dim newFS As Double = CDbl(FsStrTextBox.Text)
            ' Exit Sub leaves the whole method, so an unchanged value also skips ExamineAllLinks
            ' and refreshViews at the end. When a repeated event finds the text equal to the
            ' stored value, it returns without prompting again.
            If newFS = CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages(childSectionIndex).FS_TiebackSTR Then Exit Sub
            ' The upper bound GetDouble(248) is applied first and the lower bound GetDouble(69)
            ' last. If the two bounds ever cross, the lower bound wins.
            newFS = Math.Min(newFS, BinaryResources.GetDouble(248))
            newFS = Math.Max(newFS, BinaryResources.GetDouble(69))

            Dim msg As String
            Dim title As String
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                title = UnitConversions.AppTitle & TextDecoder.Decode("", 63104)
                msg = TextDecoder.Decode("", 63264)
                msg &= TextDecoder.Decode("", 61322)

            Else
                title = UnitConversions.AppTitle & TextDecoder.Decode("", 60489)
                msg = TextDecoder.Decode("", 63455)
                msg &= TextDecoder.Decode("", 58801)
            End If
            ' The reply is compared with BinaryResources.GetInt(17) below to decide between one
            ' stage and the parent's whole stage range.
            Dim answer As MsgBoxResult = MsgBox(msg, BinaryResources.GetInt(15), title)

            'write it
            Dim z As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' z and y start equal, so by default only the current stage is written.
            Dim y As Integer = z
            If answer = BinaryResources.GetInt(17) Then
                z = BinaryResources.GetInt(1)
                ' The upper end comes from the parent's Stages.Count, matching the section the
                ' loop writes to.
                y = CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages.Count - BinaryResources.GetInt(0)

            End If

            ' A failure mid-loop is swallowed. Stages before the failing index keep newFS and the
            ' rest keep their old value.
            Try
                For c = z To y Step BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages(c).FS_TiebackSTR = newFS
                Next
            Catch ex As Exception

            End Try


        Catch ex As Exception
            Try
                ' Restores the text box to the stored value so it never shows text that could not
                ' be parsed.
                FsStrTextBox.Text = CStr(CountryLookup.Project3D.DesignSections(parentSectionIndex).Stages(childSectionIndex).FS_TiebackSTR)
            Catch ex2 As Exception
                FsStrTextBox.Text = CStr(BinaryResources.GetDouble(111))
            End Try
        End Try
        ' Runs after a successful write and after a parse failure alike, but not after the early
        ' Exit Sub above.
        SummaryTableBuilder.ExamineAllLinks(parentSectionIndex, CountryLookup.Project3D.DesignSections)

        refreshViews()
        Me.Invalidate()

    End Sub

    Private Sub TXT_TB_FS__STR_KeyPressed(a As Object, b As KeyEventArgs) Handles FsStrTextBox.KeyDown
        Try
            ' Compares the key code's decimal text with a decoded string. It calls the validation
            ' handler with Nothing as event args, which that handler never reads.
            If b.KeyValue.ToString = TextDecoder.Decode("", 63380) Then TXT_TB_FS_STR_Validated(a, Nothing)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation and, on the reply matching BinaryResources.GetInt(17), adds a stage to
    ''' the parent design section through AddStageDS. Views are refreshed whatever the reply.
    ''' </summary>
    Private Sub BTN_Stage_Add_Click(a As System.Object, b As System.EventArgs) Handles StageAddButton.Click
        Dim Sn, Sq As String
        ' x is derived from the selected section's Stages.Count and is only used to build the
        ' prompt text.
        Dim x As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
        Dim m As Integer = UnitConversions.SelectedLoadCase

        ' The stage is added to the parent section, not to the selected section, so child sections
        ' are not extended directly here.
        m = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, m)


        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then

            Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 63678)
            Sn = TextDecoder.Decode("", 57353) & x & TextDecoder.Decode("", 63442)
        Else

            Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 58169)
            Sn = TextDecoder.Decode("", 60587) & x & TextDecoder.Decode("", 60256)
            Sn &= TextDecoder.Decode("", 58245)
        End If
        Beep()
        If MsgBox(Sn, BinaryResources.GetInt(15), Sq) = BinaryResources.GetInt(17) Then SummaryTableBuilder.AddStageDS(CountryLookup.Project3D.DesignSections, m)

        Try
            ' A refresh failure is swallowed so that Invalidate still runs.
            refreshViews()
        Catch ex As Exception

        End Try

        Me.Invalidate()
    End Sub


    ''' <summary>
    ''' Deletes the current stage from the parent after confirmation. It then moves CurrentStage of
    ''' the parent, of each child section and of the selected section to the same index, so they
    ''' stay aligned.
    ''' </summary>
    Private Sub BTN_Stage_Delete_Click(a As Object, b As EventArgs) Handles StageDeleteButton.Click
        Beep()
        Dim f, Sq As String
        ' The stage index is captured before deletion and later used to compute the new
        ' CurrentStage.
        Dim DSchildIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim parentIndex, i, ii As Integer
        Dim ArrayOfDSchildrenIndexes() As Integer
        ' PrimaryFlag is set here and set back at the end, after the Try, so it is restored even
        ' when deletion throws.
        SummaryTableBuilder.PrimaryFlag = BinaryResources.GetInt(0)
        If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
            Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 61998)
            f = TextDecoder.Decode("", 62963)
            f &= TextDecoder.Decode("", 59365) & DSchildIndex & TextDecoder.Decode("", 61442) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(DSchildIndex).Name & TextDecoder.Decode("", 60112)


        Else
            Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 60947)
            f = TextDecoder.Decode("", 62563) & DSchildIndex & TextDecoder.Decode("", 61442) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(DSchildIndex).Name & TextDecoder.Decode("", 61775)

        End If



        Try
            ' This prompt uses the button set from BinaryResources.GetInt(2), not the GetInt(15)
            ' used by the other stage prompts.
            If MsgBox(f, BinaryResources.GetInt(2), Sq) = BinaryResources.GetInt(17) Then
                parentIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                SummaryTableBuilder.DeleteStageDS(CountryLookup.Project3D.DesignSections, parentIndex, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, BinaryResources.GetInt(1))

                ' ArrayOfDSchildrenIndexes is passed unassigned. The loop below runs only when
                ' IsNothing on it equals BinaryResources.GetInt(1).
                SummaryTableBuilder.FindAllChildrenIndexes(ArrayOfDSchildrenIndexes, parentIndex, CountryLookup.Project3D)
                ' Moves back from the deleted index by GetInt(0). Math.Max keeps the result from
                ' dropping below GetInt(1).
                CountryLookup.Project3D.DesignSections(parentIndex).CurrentStage = Math.Max(BinaryResources.GetInt(1), DSchildIndex - BinaryResources.GetInt(0))

                If IsNothing(ArrayOfDSchildrenIndexes) = BinaryResources.GetInt(1) Then
                    ' Each child section gets the same CurrentStage as the parent so all linked
                    ' sections point at the same stage after the delete.
                    For i = BinaryResources.GetInt(1) To ArrayOfDSchildrenIndexes.GetUpperBound(BinaryResources.GetInt(1))
                        ii = ArrayOfDSchildrenIndexes(i)
                        CountryLookup.Project3D.DesignSections(ii).CurrentStage = Math.Max(BinaryResources.GetInt(1), DSchildIndex - BinaryResources.GetInt(0))
                    Next
                    CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage = Math.Max(BinaryResources.GetInt(1), DSchildIndex - BinaryResources.GetInt(0))
                End If
            End If
        Catch ex As Exception

        End Try
        ' Restores PrimaryFlag and resets ShowLabels and ShowNews after every delete attempt,
        ' whether confirmed, declined or failed.
        SummaryTableBuilder.PrimaryFlag = BinaryResources.GetInt(1)
        SummaryTableBuilder.ShowLabels = BinaryResources.GetInt(0)

        UnitConversions.ShowNews = BinaryResources.GetInt(0)


        f = CStr(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)
        refreshViews()
        Me.Invalidate()

    End Sub




    ''' <summary>
    ''' Inserts a stage into the parent section at the selected section's current stage after
    ''' confirmation. PrimaryFlag is held at GetInt(0) for the duration and restored after the views
    ''' are refreshed.
    ''' </summary>
    Private Sub BTN_Stage_Insert_Click(a As Object, b As EventArgs) Handles StageInsertButton.Click


        Dim Sn, Sq As String
        Sn = ""
        ' Sn and Sq are preset because one branch below never assigns Sq before MsgBox uses it.
        Sq = ""
        SummaryTableBuilder.PrimaryFlag = BinaryResources.GetInt(0)
        Dim re, childIndex, k As Integer
        ' re is derived from the selected section's Stages.Count and bounds the interior case
        ' tested below.
        re = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - BinaryResources.GetInt(0)
        childIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

        'Stage insert
        If childIndex < re And childIndex > BinaryResources.GetInt(1) Then
            ' This branch runs when the current stage lies strictly between GetInt(1) and re. The
            ' prompt names the preceding stage (floored by Math.Max) and the current stage.
            If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                Sq = TextDecoder.Decode("", 59808)
                Sn = TextDecoder.Decode("", 57421) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(Math.Max(childIndex - BinaryResources.GetInt(0), BinaryResources.GetInt(1))).Name & TextDecoder.Decode("", 58710) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(childIndex).Name & TextDecoder.Decode("", 62870)
                Sn &= TextDecoder.Decode("", 58484)

            Else

                Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 63392)
                Sn = TextDecoder.Decode("", 58738) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(Math.Max(childIndex - BinaryResources.GetInt(0), BinaryResources.GetInt(1))).Name & TextDecoder.Decode("", 58670) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(childIndex).Name & TextDecoder.Decode("", 60863)

            End If
            k = MsgBox(Sn, BinaryResources.GetInt(2), Sq)

        Else

            ' Here the current stage is at either end of the range, so the prompt names only the
            ' current stage.
            If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                Sn = TextDecoder.Decode("", 61183) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(childIndex).Name & TextDecoder.Decode("", 62870)
                Sn &= TextDecoder.Decode("", 58484)

            Else

                Sq = UnitConversions.AppTitle & TextDecoder.Decode("", 63392)
                Sn = TextDecoder.Decode("", 58052) & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(childIndex).Name & TextDecoder.Decode("", 58367)

            End If
            k = MsgBox(Sn, BinaryResources.GetInt(2), Sq)

        End If

        ' Only the reply matching BinaryResources.GetInt(17) inserts. Other replies fall through
        ' to the refresh.
        If k = BinaryResources.GetInt(17) Then
            Dim parentIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            SummaryTableBuilder.InsertStageDS(CountryLookup.Project3D.DesignSections, parentIndex, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)
            Me.Invalidate()

        End If

        refreshViews()
        Me.Invalidate()
        SummaryTableBuilder.PrimaryFlag = BinaryResources.GetInt(1)


    End Sub

    Private Sub BTN_Stage_Copy_Click(a As Object, b As EventArgs) Handles StageCopyButton.Click
        ' Only records the current stage index in UnitConversions.ActiveSoilIndex. No stage data
        ' is copied here.
        UnitConversions.ActiveSoilIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

    End Sub


End Class
