Imports ETABSv1
Imports Newtonsoft.Json
Imports SAP2000v1


Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DeepEx
Imports Microsoft.Office.Interop

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region " DEEP EXCAVATION MODULE MAIN "


#Region " MODULE FUNCTIONS "

#Region " COMMON METHODS "

    Private Function SelectedTreeAllPath_Action(ByRef a_SelectedTree_TREE_ALL_Path() As Integer, ByRef a_Action As Integer) As Boolean
        Dim zIex As Integer
        Dim zFlag As Boolean
        Dim zFF As String = ""
        ' zSX is the function's result. It starts as BinaryResources.GetInt(1) converted to
        ' Boolean and keeps that value unless a branch below overwrites it.
        Dim zSX As Boolean = BinaryResources.GetInt(1)
        ' This outer Try absorbs any failure in the dispatch, including an index outside a short
        ' path array or a Nothing array from a caller. Control then still reaches the view refresh
        ' below.
        Try
            ' The top-level branch is chosen by the path element at position
            ' BinaryResources.GetInt(1). Only the values 0 to 3 are handled; any other value skips
            ' straight to the refresh and returns the initial zSX.
            Select Case a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(1))
                Case = 0
                    If a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0)) >= BinaryResources.GetInt(1) Then
                        ' GetMyDSparent turns the raw path element into the design-section index
                        ' zDSi. Every DesignSections(zDSi) access in the support branches uses
                        ' that index.
                        Dim zDSi As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0)))
                        Select Case a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(3))
                            Case = 0
                            Case = 1
                                zFF = zFF
                                ' This checks the path's upper bound before the deeper elements
                                ' are read. A shorter path skips every action in this branch.
                                If a_SelectedTree_TREE_ALL_Path.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(3) Then
                                    Select Case a_Action
                                        Case = 4
                                        Case = -1
                                            ' Action -1 is the query used by the right-click
                                            ' handler. It sets the result and returns at once, so
                                            ' no model change and no view refresh happen.
                                            zSX = BinaryResources.GetInt(0)
                                            Return zSX
                                        Case = 0
                                            ' Links are examined before the support form is built.
                                            ' zIex is still its default 0 here and zFlag is False,
                                            ' and both are passed to the form's constructor.
                                            SummaryTableBuilder.ExamineAllLinks(zDSi, CountryLookup.Project3D.DesignSections)
                                            Dim zMC As FRM_HelicalPileSupport = New FRM_HelicalPileSupport(zIex, CountryLookup.Project3D.DesignSections(zDSi).CurrentStage, zDSi, zFlag)
                                            Try
                                                ' The form is disposed right after construction, and
                                                ' nothing is read back from it. The tree is then
                                                ' rebuilt with Update_TreeALL.
                                                zMC.Dispose()
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                                            Catch ex As Exception
                                            End Try
                                        Case = 1
                                            Try
                                                SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                                            Catch ex As Exception
                                            End Try
                                        Case = 2
                                            Try
                                                If a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2)) >= BinaryResources.GetInt(1) Then
                                                    ' The stage index is floored at
                                                    ' BinaryResources.GetInt(1) with Math.Max, so a
                                                    ' CurrentStage below that floor edits the floor
                                                    ' stage instead.
                                                    zIex = Math.Max(CountryLookup.Project3D.DesignSections(zDSi).CurrentStage, BinaryResources.GetInt(1))
                                                    ' Action 2 writes GetInt(0) into IsActive for the
                                                    ' anchor picked by path element GetInt(2), and
                                                    ' action 3 writes GetInt(1). ExamineAllLinks then
                                                    ' re-examines the section; the tree itself is not
                                                    ' rebuilt and only the final refresh runs.
                                                    CountryLookup.Project3D.DesignSections(zDSi).Anchors3(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2))).MyPile.IsActive(zIex) = BinaryResources.GetInt(0)
                                                    SummaryTableBuilder.ExamineAllLinks(zDSi, CountryLookup.Project3D.DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Case = 3
                                            Try
                                                If a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2)) >= BinaryResources.GetInt(1) Then
                                                    zIex = Math.Max(CountryLookup.Project3D.DesignSections(zDSi).CurrentStage, BinaryResources.GetInt(1))
                                                    CountryLookup.Project3D.DesignSections(zDSi).Anchors3(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2))).MyPile.IsActive(zIex) = BinaryResources.GetInt(1)
                                                    SummaryTableBuilder.ExamineAllLinks(zDSi, CountryLookup.Project3D.DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                    End Select
                                End If
                            Case = 2
                                ' For this node type, every listed action except -1 does nothing.
                                ' Those actions fall through to the refresh and return the initial
                                ' zSX.
                                Select Case a_Action
                                    Case = 0
                                    Case = 1
                                    Case = 2
                                    Case = 3
                                    Case = 4
                                    Case = -1
                                        zSX = BinaryResources.GetInt(0)
                                        Return zSX
                                End Select
                            Case = 3
                                ' Here the branch depends on how long the path is. An upper bound
                                ' of GetInt(2) is treated as a footing node, and GetInt(15) as a
                                ' pile inside a footing.
                                Select Case a_SelectedTree_TREE_ALL_Path.GetUpperBound(BinaryResources.GetInt(1))
                                    Case BinaryResources.GetInt(2)
                                        Select Case a_Action
                                            Case -1, 0
                                            Case = 1
                                                'REMOVE FOOTING
                                                zFF = TextDecoder.Decode("", 63055)
                                                ' The footing is removed only when the MsgBox with
                                                ' style GetInt(15) returns GetInt(17). Any other
                                                ' answer leaves the model unchanged.
                                                If MsgBox(zFF, BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 59172)) = BinaryResources.GetInt(17) Then
                                                    ' The section index is computed again here with
                                                    ' GetMyDSparent, the same lookup used for supports.
                                                    Dim zFootingDSi As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0)))
                                                    ' RemoveAt shifts every later footing down by one.
                                                    ' ExamineAllLinks therefore runs afterwards, against
                                                    ' the shortened list, before the tree is rebuilt.
                                                    CountryLookup.Project3D.DesignSections(zFootingDSi).Footings.RemoveAt(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2)))
                                                    SummaryTableBuilder.ExamineAllLinks(zFootingDSi, CountryLookup.Project3D.DesignSections)
                                                    Try
                                                        SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                        End Select
                                    Case BinaryResources.GetInt(15)
                                        ' This branch indexes DesignSections with the raw path
                                        ' element, not with the GetMyDSparent result used in the
                                        ' footing and support branches.
                                        Dim zDS As SummaryTableBuilder.DesignSection = CountryLookup.Project3D.DesignSections(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0)))
                                        Dim zF As FootingModule.Footing = zDS.Footings(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(2)))
                                        Select Case a_Action
                                            Case = 4
                                            Case = -1
                                                zSX = BinaryResources.GetInt(0)
                                                Return zSX
                                            Case = 1
                                                zFF = TextDecoder.Decode("", 57609)
                                                If MsgBox(zFF, BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 59172)) = BinaryResources.GetInt(17) Then
                                                    ' Deleting a pile also requires the GetInt(17)
                                                    ' confirmation. Unlike footing removal, it is not
                                                    ' followed by ExamineAllLinks.
                                                    zF.Piles.RemoveAt(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(15)))
                                                    Try
                                                        SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            Case = 2
                                                ' Actions 2 and 3 toggle the pile's IsActive at
                                                ' zDS.CurrentStage directly, with no Math.Max floor.
                                                ' Neither action rebuilds the tree.
                                                zF.Piles(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(15))).Element.MyPile.IsActive(zDS.CurrentStage) = BinaryResources.GetInt(0)
                                            Case = 3
                                                zF.Piles(a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(15))).Element.MyPile.IsActive(zDS.CurrentStage) = BinaryResources.GetInt(1)
                                        End Select
                                End Select
                        End Select
                    End If
                Case = 1
                    ' This node type ignores the action and only sets the result to GetInt(1)
                    ' before the refresh.
                    zSX = BinaryResources.GetInt(1)
                Case = 2
                    Select Case a_Action
                        Case = 1
                        Case = 2
                        Case = 3
                        Case = -1
                            zSX = BinaryResources.GetInt(0)
                            Return zSX
                        Case = 0
                            If a_SelectedTree_TREE_ALL_Path.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                                ' The section id passed to LayerData is the path element plus
                                ' GetInt(0).
                                Dim zDSid As Integer = a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)
                                ' LayerData receives the section id and the currently selected
                                ' load case. It is disposed straight after construction, and then
                                ' the tree is rebuilt.
                                Dim zLID As LayerData = New LayerData(zDSid, UnitConversions.SelectedLoadCase, BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                                Try
                                    zLID.Dispose()
                                Catch ex As Exception
                                End Try
                                Try
                                    ' This rebuild passes GetInt(0) as its second argument, where
                                    ' the other rebuilds in this method pass GetInt(1).
                                    SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                                Catch ex As Exception
                                End Try
                                Try
                                    ' The boring index is read from the selected section before
                                    ' the combo list is repopulated. It is then applied after
                                    ' Update_BoringListElegant, so the selection refers to the new
                                    ' items.
                                    Dim zBoreIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex - BinaryResources.GetInt(0)
                                    Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)
                                    BoringBox.SelectedIndex = zBoreIndex
                                Catch ex As Exception
                                End Try
                            End If
                    End Select
                Case = 3
                    Select Case a_Action
                        Case = 1
                        Case = 2
                        Case = 3
                        Case = 4
                        Case = -1
                            zSX = BinaryResources.GetInt(0)
                            Return zSX
                        Case = 0
                            If a_SelectedTree_TREE_ALL_Path.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                                Select Case a_SelectedTree_TREE_ALL_Path(BinaryResources.GetInt(0))
                                    Case = 0
                                        ' zIex is the current upper bound of HelicalAnchors, which
                                        ' is the last existing anchor.
                                        zIex = CountryLookup.HelicalAnchors.GetUpperBound(BinaryResources.GetInt(1))
                                        ' ReDim Preserve grows ExtraSettings while keeping its
                                        ' existing entries.
                                        ReDim Preserve CountryLookup.Project3D.ExtraSettings(zIex + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                                        CountryLookup.Project3D.ExtraSettings(zIex + BinaryResources.GetInt(0)) = New MOD_Helical.Helical_Anchor
                                        ' Copy is given the last anchor and the slot one above it,
                                        ' seeding the new entry from the previous anchor's data.
                                        CountryLookup.HelicalAnchors(zIex).Copy(CountryLookup.HelicalAnchors(zIex), CountryLookup.HelicalAnchors(zIex + BinaryResources.GetInt(0)))
                                        ' The new anchor's name is a decoded prefix followed by
                                        ' its index.
                                        CountryLookup.HelicalAnchors(zIex + BinaryResources.GetInt(0)).Name = TextDecoder.Decode("Helical_Anchor_", 60677) & CStr(zIex + BinaryResources.GetInt(0))
                                        ' zIex is advanced to the new anchor's index, so
                                        ' FRM_Helical opens on the copy rather than on its source.
                                        zIex += BinaryResources.GetInt(0)
                                        Dim zFRMp As FRM_Helical = New FRM_Helical(zIex, UnitConversions.SelectedLoadCase)
                                        Try
                                            zFRMp.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(1), BinaryResources.GetInt(43), BinaryResources.GetInt(0))
                                        Catch ex As Exception
                                        End Try
                                End Select
                            End If
                    End Select
            End Select
        Catch ex As Exception
        End Try
        ' The refresh runs after every path that did not return early, even when the dispatch
        ' above threw. It redraws the views and then each MDI child starting at index GetInt(1).
        Try
            Me.refreshViews()
            For zil = BinaryResources.GetInt(1) To Me.MdiChildren.GetUpperBound(BinaryResources.GetInt(1))
                Me.MdiChildren(zil).Refresh()
            Next
        Catch ex As Exception
        End Try
        Return zSX
    End Function
    ''' <summary>
    ''' The selected node's Tag is parsed into a kind and an index. A matching editor is opened,
    ''' then the node's text and icon are regenerated from the model. The node is removed when no
    ''' text comes back.
    ''' </summary>
    Private Sub SelectedTreeStageEdit(ByVal a_DesignSectionStageIndex As Integer, ByRef a_Section As SummaryTableBuilder.DesignSection, ByVal a_DesignSectionIndex As Integer, ByRef a_TREE_ALL As System.Windows.Forms.TreeView)
        Dim zInd As Integer
        Dim zFlag As Boolean
        Dim zSX As Boolean
        Dim zW As String = ""
        Try
            ' A decoded terminator is appended to the Tag so that IndexOf always finds an end
            ' marker after the index digits.
            Dim zName As String = a_TREE_ALL.SelectedNode.Tag & TextDecoder.Decode("_", 60961)
            Dim zEndIndex As Integer = zName.IndexOf(TextDecoder.Decode("#", 58960))
            ' zW takes the Tag text from position GetInt(1), with the separator's position as its
            ' length. It holds the kind compared in both Select blocks.
            zW = zName.Substring(BinaryResources.GetInt(1), zEndIndex)
            Dim zJ0 As Integer = zEndIndex + BinaryResources.GetInt(0)
            zEndIndex = zName.IndexOf(TextDecoder.Decode("_", 60961))
            ' CInt throws on non-numeric text between the separator and the terminator. The catch
            ' then leaves zInd at 0, and the second block runs with that index.
            zInd = CInt(zName.Substring(zJ0, zEndIndex - zJ0))
            Select Case zW.ToUpper
                Case TextDecoder.Decode("HELICAL", 58702)
                Case TextDecoder.Decode("PILE", 62211)
                    ' This is the only editor whose result is checked. zSX becomes GetInt(0) when
                    ' GetValues returns True, and that triggers the full rebuild and GUI update at
                    ' the end of the method.
                    Dim zk As WaterData = New WaterData(CBool(BinaryResources.GetInt(1)), zInd, a_DesignSectionIndex, a_DesignSectionStageIndex, TextDecoder.Decode("WaterLoad", 63266))
                    If zk.GetValues Then
                        zSX = BinaryResources.GetInt(0)
                    End If
                Case TextDecoder.Decode("LINE", 58789)
                    ' The editor forms in these cases are disposed right after construction.
                    ' Nothing is read from them; the second block re-reads the model instead.
                    Dim zC As FRM_HelicalPileSupport = New FRM_HelicalPileSupport(zInd, a_DesignSectionStageIndex, a_DesignSectionIndex, zFlag)
                    Try
                        zC.Dispose()
                    Catch ex As Exception
                    End Try
                Case TextDecoder.Decode("WATER", 62874)
                    Dim zLLc As FRM_EditSurfaceLoad = New FRM_EditSurfaceLoad(zInd, a_DesignSectionStageIndex, a_DesignSectionIndex)
                    Try
                        zLLc.Dispose()
                    Catch ex As Exception
                    End Try
                Case TextDecoder.Decode("LINELOAD", 63218)
                    Dim zLLci As FRM_EditLineLoad = New FRM_EditLineLoad(zInd, a_DesignSectionStageIndex, a_DesignSectionIndex)
                    Try
                        zLLci.Dispose()
                    Catch ex As Exception
                    End Try
            End Select
        Catch ex As Exception
        End Try
        ' This second block runs even when the first one failed. It builds the node's new text and
        ' picks an image index zZm for that kind.
        Dim zEDT_S As String
        Dim zS_Text As String = ""
        Dim zZm As Integer
        Dim zstage As StageListHelpers.StageSettings
        Try
            zEDT_S = zW.ToUpper
            Select Case zEDT_S
                Case TextDecoder.Decode("HELICAL", 58702)
                    zstage = a_Section.Stages(a_DesignSectionStageIndex)
                    zS_Text = SummaryTableBuilder.GET_ClassicalAssumptions(zstage, TextDecoder.Decode("Helical Pile Element", 61387))
                    zZm = BinaryResources.GetInt(173)
                Case TextDecoder.Decode("PILE", 62211)
                    zS_Text = SummaryTableBuilder.Get_WaterStageTreeText(a_DesignSectionIndex, a_DesignSectionStageIndex, zInd, CountryLookup.Project3D.DesignSections)
                    zZm = BinaryResources.GetInt(173)
                    ' The section's water mode, offset by GetInt(0), picks which increment is
                    ' added to the base image GetInt(173). A mode outside 0 to 3 keeps the base
                    ' image.
                    Select Case CountryLookup.Project3D.DesignSections(a_DesignSectionIndex).Stages(a_DesignSectionStageIndex).WaterData.Mode - BinaryResources.GetInt(0)
                        Case 0
                            zZm += BinaryResources.GetInt(0)
                        Case = 1
                            zZm += BinaryResources.GetInt(3)
                        Case = 2
                            zZm += BinaryResources.GetInt(2)
                        Case = 3
                            zZm += BinaryResources.GetInt(15)
                    End Select
                Case TextDecoder.Decode("LINE", 58789)
                    zS_Text = SummaryTableBuilder.Get_SupportStageTreeText(a_DesignSectionIndex, a_DesignSectionStageIndex, zInd, CountryLookup.Project3D.DesignSections)
                    zZm = BinaryResources.GetInt(1)
                    ' An inactive support keeps image GetInt(1). An active one uses GetInt(263)
                    ' plus its pile Type, so each pile type maps to its own icon.
                    If a_Section.Anchors3(zInd).IsActive(a_DesignSectionStageIndex) Then
                        zZm = BinaryResources.GetInt(263) + a_Section.Anchors3(zInd).MyPile.Type
                    End If
                Case TextDecoder.Decode("WATER", 62874)
                    zS_Text = SummaryTableBuilder.Get_SurchargeStageTreeText(a_DesignSectionIndex, a_DesignSectionStageIndex, zInd, CountryLookup.Project3D.DesignSections)
                    zZm = BinaryResources.GetInt(1)
                    ' For surcharges and line loads, the image depends first on whether the item
                    ' is active at this stage and then on IsOnWall.
                    If a_Section.Surcharges(zInd).Stages(a_DesignSectionStageIndex).IsActive Then
                        If a_Section.Surcharges(zInd).IsOnWall Then
                            zZm = BinaryResources.GetInt(296)
                        Else
                            zZm = BinaryResources.GetInt(298)
                        End If
                    End If
                Case TextDecoder.Decode("LINELOAD", 63218)
                    zS_Text = SummaryTableBuilder.Get_LineLoadStageTreeText(a_DesignSectionIndex, a_DesignSectionStageIndex, zInd, CountryLookup.Project3D.DesignSections)
                    zZm = BinaryResources.GetInt(1)
                    If a_Section.LineLoads(zInd).IsActive(a_DesignSectionStageIndex) Then
                        If a_Section.LineLoads(zInd).IsOnWall Then
                            zZm = BinaryResources.GetInt(290)
                        Else
                            zZm = BinaryResources.GetInt(294)
                        End If
                    End If
            End Select
            ' A non-empty text updates the node in place. An empty text removes the node, so items
            ' whose text builder returns nothing disappear from the tree.
            If zS_Text <> "" Then
                a_TREE_ALL.SelectedNode.Text = zS_Text
                a_TREE_ALL.SelectedNode.SelectedImageIndex = zZm
                a_TREE_ALL.SelectedNode.ImageIndex = zZm
            Else
                a_TREE_ALL.SelectedNode.Remove()
            End If

        Catch ex As Exception
        End Try
        ' The full tree rebuild runs only when the water editor reported True through zSX.
        If zSX Then
            Try
                SummaryTableBuilder.Update_TreeALL(a_TREE_ALL, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
            Catch
            End Try
        End If
        Try
            If zSX Then
                ' The GUI update uses the section for UnitConversions.SelectedLoadCase and its
                ' CurrentStage, not the a_DesignSectionIndex and stage passed in.
                UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase), CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage))
            End If
        Catch ex As Exception
        End Try


    End Sub

#End Region


    ''' <summary>
    ''' Double-click only obtains the path with SelectedTreeAllPath. Unlike the key and mouse
    ''' handlers, it does not call SelectedTreeAllPath_Action itself.
    ''' </summary>
    Private Sub TREE_ALL_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SectionTree.DoubleClick
        Dim zPath As Integer()
        SelectedTreeAllPath(zPath, BinaryResources.GetInt(0))
    End Sub
    Private Sub TREE_ALL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SectionTree.KeyDown
        Try
            ' Only the key whose KeyValue equals GetInt(173) opens the selected item, through
            ' action 0.
            If e.KeyValue = BinaryResources.GetInt(173) Then
                Dim zci As Integer()
                ' Obtaining the path and running the action sit in separate Try blocks. If the
                ' first fails, zci can still be Nothing; the action's outer catch then absorbs the
                ' resulting exception and only refreshes the views.
                Try
                    SelectedTreeAllPath(zci, BinaryResources.GetInt(1))
                Catch ex As Exception
                End Try
                Try
                    SelectedTreeAllPath_Action(zci, BinaryResources.GetInt(0))
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TREE_ALL_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SectionTree.MouseClick
        ' Only the mouse button equal to GetInt(903) is handled.
        If e.Button = BinaryResources.GetInt(903) Then
            Try
                Dim zSelectedTreeAllPath() As Integer
                SelectedTreeAllPath(zSelectedTreeAllPath, BinaryResources.GetInt(1))
                ' Action -1 is a query. In the branches that check for it, it returns before any
                ' edit or refresh. The Boolean result is discarded here.
                SelectedTreeAllPath_Action(zSelectedTreeAllPath, -1)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region " BUTTON CONTROLS "


    ''' <summary>
    ''' One handler serves both buttons. The sender's Name is late-bound converted to Integer; a
    ''' name that is not numeric throws, and the catch leaves ss at 0 for AboutForm.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtraActionButton.Click, SpareButton.Click
        Dim ss As Integer
        Try
            ss = sender.Name
        Catch ex As Exception
        End Try
        Dim dd As New AboutForm(ss)
        Try
            ' The about form is disposed right after construction, and nothing is read back from
            ' it.
            dd.Dispose()
        Catch
        End Try
    End Sub

#End Region

#End Region

End Class
