' Rebuilds the project TreeView from the in-memory model: design sections, borings, soil layers
' and helical anchors. Update_GenTree clears and refills only the root nodes selected by UpdateALL
' or UpdateItem1. For each design section it builds four positional groups (stages, piles, axial
' loads, pile caps), and for every stage it calls Update_GenTreeStageAssumptions, which adds an
' assumptions node, a water node, and one node per pile, surcharge or line load that changes state
' in that stage. The Get_*StageTreeText helpers compare a stage with the one before it, so only
' additions and removals produce text, and empty text produces no node. Nodes are reached by
' index, so the order in which children are added defines the addresses that later lines, and the
' Tag strings, depend on.
Imports System.Windows.Forms
Imports OpenTK.Graphics.OpenGL
Imports OpenTK
Imports System.Math
Imports netDxf
Imports netDxf.Entities
Imports HelixPile.MODmaterials
Imports HelixPile.MODsoils
Imports HelixPile.GeometryHelpers
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_UTILITY
Imports DeepExCloud
Imports DeepExCloud.DataManager
Imports HelixPile.MOD_Footings
Imports DeepEx


Partial Module MOD_DesignSection

    ''' <summary>
    ''' Root indices are fixed: 0 holds design sections, 1 soils, 2 borings and 3 helical anchors.
    ''' UpdateItem1 selects them as 0→root 0, 1→root 2, 2→root 1, 3→root 3. Each block has its own
    ''' Try, so a failure in one root does not stop the others from being refreshed.
    ''' </summary>
    Public Sub Update_GenTree(ByRef TR As TreeView, ByRef DS() As SummaryTableBuilder.DesignSection, ByRef SL As List(Of EarthPressure.SoilLayer2), ByRef MyB As List(Of BoringHelpers.Boring), ByVal UpdateALL As Boolean, ByVal UpdateItem1 As Integer, ByVal ExpandItem1 As Boolean)
        Dim i2 As Integer
        Dim DesignSectionStageBlockICO As Integer
        Dim a1, ax As Integer
        Dim a As String
        Dim b As String
        Dim s As Integer
        Dim o As Integer
        Try
            ' GetUpperBound on an empty array returns -1, so the section loop below adds nothing.
            a1 = DS.GetUpperBound(0)
            o = 0
            If UpdateALL = True Or UpdateItem1 = 0 Then
                ' Clearing first makes each section's position in the tree equal its array index
                ' i2, which the Item(i2) calls rely on.
                TR.Nodes.Item(o).Nodes.Clear()

                For i2 = 0 To a1
                    TR.Nodes.Item(o).Nodes.Add(DS(i2).Name)
                    ' The icon is copied from the root, but the lines further down overwrite it
                    ' with 5.
                    DesignSectionStageBlockICO = TR.Nodes.Item(o).ImageIndex
                    TR.Nodes.Item(o).Nodes.Item(i2).ImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(o).Nodes.Item(i2).SelectedImageIndex = DesignSectionStageBlockICO

                    ' ax is the last stage index. The label counts Count-1 stages, while the loop
                    ' adds one node for every stage. For example, Count = 4 gives the text "3
                    ' stages" and stage nodes 0 through 3.
                    ax = DS(i2).Stages.Count - 1
                    If LangNumber = 1 Then
                        a = CStr(DS(i2).Stages.Count - 1) + " fasi"
                    Else
                        a = CStr(DS(i2).Stages.Count - 1) + " stages"
                    End If

                    ' The stage group is always child 0 of the section.
                    ' Update_GenTreeStageAssumptions addresses it as Nodes.Item(0).
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Add(a)
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(0).ImageIndex = 30
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(0).SelectedImageIndex = 30

                    TR.Nodes.Item(o).Nodes.Item(i2).ImageIndex = 5
                    TR.Nodes.Item(o).Nodes.Item(i2).SelectedImageIndex = 5

                    Try
                        For s = 0 To ax
                            ' A single-space name marks an unnamed stage. Renaming assigns to the
                            ' stage object itself, so the default name persists in the model, not
                            ' only in the tree.
                            If DS(i2).Stages(s).Name = " " Then
                                If LangNumber = 1 Then
                                    DS(i2).Stages(s).Name = "Fase " + CStr(s)
                                Else
                                    DS(i2).Stages(s).Name = "Stage " + CStr(s)
                                End If
                            End If

                            a = CStr(s) + ": " + DS(i2).Stages(s).Name
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(0).Nodes.Add(a)
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(0).Nodes.Item(s).ImageIndex = 30
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(0).Nodes.Item(s).SelectedImageIndex = 30

                            ' This call must come after the Add above, because it reaches the new
                            ' stage node by index s.
                            Update_GenTreeStageAssumptions(i2, s, DS, TR)
                        Next
                    Catch ex As Exception

                    End Try

                    If LangNumber = 1 Then
                        a = "Pilastri"
                    Else
                        a = "Piles"
                    End If
                    ' The piles group is always child 1 of the section.
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Add(a)
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).ImageIndex = 18
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).SelectedImageIndex = 18
                    Try
                        For s = 0 To DS(i2).Anchors3.Count - 1
                            b = ""
                            DesignSectionStageBlockICO = TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).ImageIndex
                            ' b is always empty here, so the label is only the index and the pile
                            ' elevation rounded to 2 decimals.
                            a = CStr(s) + ": Z= " + CStr(Math.Round(DS(i2).Anchors3(s).MyPile.Z, 2)) + b
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).Nodes.Add(a)
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).Nodes.Item(s).ImageIndex = DesignSectionStageBlockICO
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).Nodes.Item(s).SelectedImageIndex = DesignSectionStageBlockICO
                        Next
                    Catch ex As Exception

                    End Try


                    If LangNumber = 1 Then
                        a = "Carichi"
                    Else
                        a = "Axial pile loads"
                    End If

                    ' The axial loads group is always child 2 of the section.
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Add(a)
                    DesignSectionStageBlockICO = 22
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(2).ImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(2).SelectedImageIndex = DesignSectionStageBlockICO
                    Try
                        For s = 0 To DS(i2).Anchors3.Count - 1
                            ' Only element 0 of each load array is shown. Compression clips
                            ' AxialPrimary(0) at zero, and tension is the magnitude of the
                            ' negative part of AxialSecondary(0). For example, AxialPrimary(0) =
                            ' 120.456 and AxialSecondary(0) = -35.2 give "Fcomp= 120.46, Ftension=
                            ' 35.2". A positive AxialSecondary(0) gives Ftension= 0.
                            a = CStr(s) + ": Fcomp= " + CStr(Math.Round(Math.Max(DS(i2).Anchors3(s).MyLoads.AxialPrimary(0), 0), 2)) + MOD_3D_Project.GeneralInfo.UnitF + ", Ftension= " + CStr(Math.Round(Math.Abs(Math.Min(DS(i2).Anchors3(s).MyLoads.AxialSecondary(0), 0)), 2)) + MOD_3D_Project.GeneralInfo.UnitF
                            DesignSectionStageBlockICO = 22
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(2).Nodes.Add(a)
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(2).Nodes.Item(s).ImageIndex = DesignSectionStageBlockICO
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(2).Nodes.Item(s).SelectedImageIndex = DesignSectionStageBlockICO
                        Next
                    Catch ex As Exception

                    End Try

                    a = "Pile caps"
                    ' The pile caps group is always child 3 of the section, and its label is not
                    ' localized.
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Add(a)
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).ImageIndex = 10
                    TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).SelectedImageIndex = 10
                    Try
                        ' s3 starts at -1 so that, after the increment, it is the 0-based index of
                        ' the footing just added inside the For Each. The visible label shows s3 +
                        ' 1.
                        Dim s3 As Integer = -1
                        For Each MyF As FootingModule.Footing In DS(i2).Footings
                            s3 = s3 + 1
                            b = ""
                            ' The footing icon is taken from the piles group (child 1), which
                            ' holds 18 from the lines above.
                            DesignSectionStageBlockICO = TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(1).ImageIndex
                            a = CStr(s3 + 1) + ": " + MyF.Name
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Add(a)
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Item(s3).ImageIndex = DesignSectionStageBlockICO
                            TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Item(s3).SelectedImageIndex = DesignSectionStageBlockICO

                            ' sp is the 0-based pile counter within one footing, used the same way
                            ' as s3.
                            Dim sp As Integer = -1
                            For Each MyP As FootingModule.FootingPile In MyF.Piles
                                sp = sp + 1
                                ' Pile coordinates are rounded to 3 decimals, unlike the
                                ' elevations in the piles group, which are rounded to 2.
                                a = "Pile " + CStr(sp + 1) + ": " + MyP.GetPileName() + ", @ x= " + CStr(Math.Round(MyP.Element.X(), 3)) + ", y= " & Math.Round(MyP.Element.Y(), 3)
                                TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Item(s3).Nodes.Add(a)
                                TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Item(s3).Nodes.Item(sp).ImageIndex = 18
                                TR.Nodes.Item(o).Nodes.Item(i2).Nodes.Item(3).Nodes.Item(s3).Nodes.Item(sp).SelectedImageIndex = 18
                            Next

                        Next
                    Catch ex As Exception

                    End Try

                Next


            End If
        Catch ex As Exception
        End Try

        'HELICAL PILES
        'PILES	0	-1
        'SOILS	1	-1
        'BORINGS	2	-1
        'ANCHORS	3	-1
        Try
            ' UpdateItem1 = 1 refreshes root 2 (borings).
            o = 2
            If UpdateALL = True Or UpdateItem1 = 1 Then
                Try
                    TR.Nodes.Item(o).Nodes.Clear()
                Catch ex As Exception

                End Try

                Try
                    DesignSectionStageBlockICO = TR.Nodes.Item(o).ImageIndex
                    ' The loop starts at 1, so MyB(0) never appears. Child index is s - 1. For
                    ' example, with 3 borings, items 1 and 2 become nodes 0 and 1, labelled "1: …"
                    ' and "2: …".
                    For s = 1 To MyB.Count - 1
                        a = CStr(s) + ": " + MyB(s).Name
                        TR.Nodes.Item(o).Nodes.Add(a)
                        TR.Nodes.Item(o).Nodes.Item(s - 1).ImageIndex = DesignSectionStageBlockICO
                        TR.Nodes.Item(o).Nodes.Item(s - 1).SelectedImageIndex = DesignSectionStageBlockICO
                    Next
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try


        Try
            ' UpdateItem1 = 2 refreshes root 1 (soils).
            o = 1
            If UpdateALL = True Or UpdateItem1 = 2 Then
                Try
                    TR.Nodes.Item(o).Nodes.Clear()
                Catch ex As Exception

                End Try

                Try
                    DesignSectionStageBlockICO = TR.Nodes.Item(o).ImageIndex
                    ' As with borings, SL(0) is skipped and layer s goes to child s - 1.
                    For s = 1 To SL.Count - 1
                        b = ""
                        ' A description of a single space counts as no description, so no
                        ' parenthesized suffix is added.
                        If SL(s).Description <> " " Then
                            b = " (" + SL(s).Description + ")"
                        End If

                        a = CStr(s) + ": " + SL(s).Name + b
                        TR.Nodes.Item(o).Nodes.Add(a)
                        TR.Nodes.Item(o).Nodes.Item(s - 1).ImageIndex = DesignSectionStageBlockICO
                        TR.Nodes.Item(o).Nodes.Item(s - 1).SelectedImageIndex = DesignSectionStageBlockICO
                    Next
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try


        'HELICAL PILES
        'PILES	0	-1
        'SOILS	1	-1
        'BORINGS	2	-1
        'ANCHORS	3	-1

        Try
            ' UpdateItem1 = 3 refreshes root 3 from ModMain.HelicalAnchors rather than from a
            ' parameter.
            If UpdateALL = True Or UpdateItem1 = 3 Then
                o = 3
                Try
                    TR.Nodes.Item(o).Nodes.Clear()
                Catch ex As Exception

                End Try


                ' Unlike borings and soils, this list starts at element 0, so child index equals
                ' array index.
                Try : DesignSectionStageBlockICO = TR.Nodes.Item(o).ImageIndex : For s = 0 To ModMain.HelicalAnchors.GetUpperBound(0) : a = CStr(s) + ": " + ModMain.HelicalAnchors(s).Name : TR.Nodes.Item(o).Nodes.Add(a) : TR.Nodes.Item(o).Nodes.Item(s).ImageIndex = DesignSectionStageBlockICO : TR.Nodes.Item(o).Nodes.Item(s).SelectedImageIndex = DesignSectionStageBlockICO : Next
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the children of stage node i1 in section i. Child 0 is the assumptions node, child
    ''' 1 is the water node, and then come change events for piles, surcharges and line loads, in
    ''' that order. Each child carries a Tag whose prefix identifies the kind of item and whose
    ''' number is the stage index for the assumptions node or the item index for change nodes.
    ''' </summary>
    Public Sub Update_GenTreeStageAssumptions(ByRef i As Integer, ByRef i1 As Integer, ByRef DS() As SummaryTableBuilder.DesignSection, ByRef TR As TreeView)
        Dim i6 As Integer
        Dim a As String
        'Assumptions Node
        Dim DesignSectionStageBlockICO As Integer

        Try
            ' Removing from the last index down keeps the remaining indices valid while deleting,
            ' so repeated calls do not duplicate children.
            For i6 = TR.Nodes.Item(0).Nodes(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Count - 1 To 0 Step -1
                TR.Nodes.Item(0).Nodes(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(i6).Remove()
            Next
        Catch ex As Exception
        End Try


        ' This call always adds the assumptions node first, so it lands at index 0 and the water
        ' node at index 1.
        a = GET_ClassicalAssumptions(DS(i).Stages(i1), " ")
        TR.Nodes.Item(0).Nodes(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Add(a)
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(0).ImageIndex = 46
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(0).SelectedImageIndex = 46
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(0).Tag = "ST_" + CStr(i1)

        'Water node
        DesignSectionStageBlockICO = 46
        ' Modes 1 through 4 set icons 47 through 50. For any other mode, a keeps the assumptions
        ' text from above and the icon stays 46.
        Select Case DS(i).Stages(i1).WaterData.Mode
            Case 1
                If LangNumber = 1 Then
                    a = "Idrostatico"
                Else
                    a = "Hydrostatic: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 1
            Case 2
                If LangNumber = 1 Then
                    a = "Flusso 1D: "
                Else
                    a = "1D Flow: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 2
            Case 3
                If LangNumber = 1 Then
                    a = "Flusso 2D: "
                Else
                    a = "Flow net: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 3
            Case 4
                If LangNumber = 1 Then
                    a = "Utente: "
                Else
                    a = "Water User: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 4
        End Select


        ' The water elevation is appended with 2 decimals. For example, Z = -3.456 gives "… Elev.=
        ' -3.46".
        a = a + " Elev.= " + CStr(Math.Round(DS(i).Stages(i1).WaterData.Z, 2))
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Add(a)
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(1).ImageIndex = DesignSectionStageBlockICO
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(1).SelectedImageIndex = DesignSectionStageBlockICO
        ' The water tag is "WAT_0" for every stage. The stage is identified by the parent node.
        TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(1).Tag = "WAT_0"

        'Support Nodes (Piles)
        Try
            For i6 = 0 To DS(i).Anchors3.Count - 1
                a = ""
                ' Empty text means the pile did not change state in this stage, so no node is
                ' added. Node positions therefore do not equal i6, which is why the tag stores it.
                a = Get_SupportStageTreeText(i, i1, i6, DS)
                If a <> "" Then
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Add(a)
                    DesignSectionStageBlockICO = 0
                    ' A removed pile keeps icon 0. An active pile gets 51 plus its Type, so Type 2
                    ' gives icon 53.
                    If DS(i).Anchors3(i6).MyPile.IsActive(i1) = True Then
                        DesignSectionStageBlockICO = 51 + DS(i).Anchors3(i6).MyPile.Type
                    End If

                    ' linc is the index of the node just added, since a varying number of earlier
                    ' children were added conditionally.
                    Dim linc As Integer = TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Count - 1
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).ImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).SelectedImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).Tag = "SP_" + CStr(i6)
                    a = ""

                End If
            Next
        Catch ex As Exception
        End Try


        'Surcharges nodes
        Try
            For i6 = 0 To DS(i).Surcharges.Count - 1
                a = ""
                a = Get_SurchargeStageTreeText(i, i1, i6, DS)
                If a <> "" Then
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Add(a)
                    DesignSectionStageBlockICO = 0
                    ' Active surcharges use icon 58 when IsOnWall is true and 57 otherwise. A
                    ' removal node keeps icon 0.
                    If DS(i).Surcharges.Item(i6).Stages(i1).IsActive = True Then
                        If DS(i).Surcharges(i6).IsOnWall = True Then
                            DesignSectionStageBlockICO = 58
                        Else
                            DesignSectionStageBlockICO = 57
                        End If
                    End If

                    Dim linc As Integer = TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Count - 1
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).ImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).SelectedImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).Tag = "SUR_" + CStr(i6)
                    a = ""

                End If
            Next
        Catch ex As Exception
        End Try

        'LineLoads nodes
        Try
            For i6 = 0 To DS(i).LineLoads.Count - 1
                a = ""
                a = Get_LineLoadStageTreeText(i, i1, i6, DS)
                If a <> "" Then
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Add(a)
                    DesignSectionStageBlockICO = 0
                    ' Active line loads use icon 60 when IsOnWall is true and 59 otherwise. A
                    ' removal node keeps icon 0.
                    If DS(i).LineLoads.Item(i6).IsActive(i1) = True Then
                        If DS(i).LineLoads(i6).IsOnWall = True Then
                            DesignSectionStageBlockICO = 60
                        Else
                            DesignSectionStageBlockICO = 59
                        End If
                    End If

                    Dim linc As Integer = TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Count - 1
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).ImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).SelectedImageIndex = DesignSectionStageBlockICO
                    TR.Nodes.Item(0).Nodes.Item(i).Nodes.Item(0).Nodes.Item(i1).Nodes.Item(linc).Tag = "LLOAD_" + CStr(i6)
                    a = ""

                End If
            Next
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' In stage 0, returns text for every pile active from the start. In later stages, returns text
    ''' only when IsActive differs from the previous stage. When no text is assigned, the function
    ''' returns Nothing, which VB's string comparison treats as equal to "", so callers add no node.
    ''' </summary>
    Public Function Get_SupportStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As SummaryTableBuilder.DesignSection) As String
        Dim b As String = ""

        ' An index or null failure inside leaves b empty, so the caller silently skips that pile.
        Try
            If i1 = 0 Then
                If DS(i).Anchors3(i6).MyPile.IsActive(i1) Then
                    b = "Add pile: " + CStr(i6) + ", EL= " + CStr(Math.Round(DS(i).Anchors3(i6).MyPile.Z, 3))
                End If
            Else
                b = ""
                ' For example, IsActive(1) = False and IsActive(2) = True give "Add pile" in stage
                ' 2. The reverse gives "Remove pile". Two equal flags give no text.
                If DS(i).Anchors3(i6).MyPile.IsActive(i1) <> DS(i).Anchors3(i6).MyPile.IsActive(i1 - 1) Then
                    If DS(i).Anchors3(i6).MyPile.IsActive(i1) = True Then
                        b = "Add pile: " + CStr(i6) + ", EL= " + CStr(Math.Round(DS(i).Anchors3(i6).MyPile.Z, 3))
                    Else
                        b = "Remove pile: " + CStr(i6) + ", EL= " + CStr(Math.Round(DS(i).Anchors3(i6).MyPile.Z, 3))
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        If b <> "" Then
            Get_SupportStageTreeText = b
        End If
    End Function

    ''' <summary>
    ''' Builds the same water label as the water node in Update_GenTreeStageAssumptions, but mode 2
    ''' reads "Simple flow" in English here. Because the elevation is always appended, the result is
    ''' never empty, even for an unrecognized mode.
    ''' </summary>
    Public Function Get_WaterStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As SummaryTableBuilder.DesignSection) As String
        Dim b As String
        Dim DesignSectionStageBlockICO As Integer
        DesignSectionStageBlockICO = 46
        Select Case DS(i).Stages(i1).WaterData.Mode
            Case 1
                If LangNumber <> 1 Then
                    b = "Hydrostatic: "
                Else
                    b = "Idrostatico: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 1
            Case 2
                If LangNumber <> 1 Then
                    b = "Simple flow: "
                Else
                    b = "Flusso 1D: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 2
            Case 3
                If LangNumber <> 1 Then
                    b = "Flow net: "
                Else
                    b = "Flusso 2D: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 3
            Case 4
                If LangNumber <> 1 Then
                    b = "Water User: "
                Else
                    b = "Utente: "
                End If
                DesignSectionStageBlockICO = DesignSectionStageBlockICO + 4
        End Select
        ' For example, mode 1 with Z = 2.345 gives "Hydrostatic:  Elev.= 2.35" (2.345 rounds to
        ' even at 2 decimals, giving 2.34 or 2.35 depending on the stored binary value).
        b = b + " Elev.= " + CStr(Math.Round(DS(i).Stages(i1).WaterData.Z, 2))

        If b <> "" Then
            Get_WaterStageTreeText = b
        End If
    End Function

    ''' <summary>
    ''' Follows the same stage-transition rule as the pile text, but reads each surcharge's
    ''' per-stage entry Stages(i1). The add text shows that stage's qZ1 and qX1 rounded to 3
    ''' decimals. The remove text shows only the index.
    ''' </summary>
    Public Function Get_SurchargeStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As SummaryTableBuilder.DesignSection) As String
        Dim b As String
        If i1 = 0 Then
            If DS(i).Surcharges(i6).Stages(i1).IsActive = True Then
                ' For example, surcharge 0 active in stage 0 with qZ1 = 10.12345 and qX1 = 0 gives
                ' "ADD Surcharge: 0, qZ= 10.123 qX= 0".
                b = "ADD Surcharge: " + CStr(i6) + ", qZ= " + CStr(Math.Round(DS(i).Surcharges(i6).Stages(i1).qZ1, 3)) + " qX= " + CStr(Math.Round(DS(i).Surcharges(i6).Stages(i1).qX1, 3))
            End If
        Else
            b = ""
            If DS(i).Surcharges(i6).Stages(i1).IsActive <> DS(i).Surcharges(i6).Stages(i1 - 1).IsActive Then
                If DS(i).Surcharges(i6).Stages(i1).IsActive = True Then
                    b = "ADD Surcharge: " + CStr(i6) + ", qZ= " + CStr(Math.Round(DS(i).Surcharges(i6).Stages(i1).qZ1, 3)) + " qX= " + CStr(Math.Round(DS(i).Surcharges(i6).Stages(i1).qX1, 3))
                Else
                    b = "REMOVE Surcharge: " + CStr(i6)
                End If
            End If
        End If

        If b <> "" Then
            Get_SurchargeStageTreeText = b
        End If
    End Function

    ''' <summary>
    ''' Follows the same stage-transition rule for line loads, reading the stage-indexed arrays
    ''' IsActive, PzLoads and PxLoads. The stage-0 text labels the values Pz/Px, while later
    ''' additions label them qZ/qX.
    ''' </summary>
    Public Function Get_LineLoadStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As SummaryTableBuilder.DesignSection) As String
        Dim b As String
        If i1 = 0 Then
            If DS(i).LineLoads(i6).IsActive(i1) = True Then
                b = "ADD Line Load: " + CStr(i6) + ", Pz= " + CStr(Math.Round(DS(i).LineLoads(i6).PzLoads(i1), 3)) + " Px= " + CStr(Math.Round(DS(i).LineLoads(i6).PxLoads(i1), 3))
            End If
        Else
            b = ""
            ' A load active in both stages, even with changed magnitudes, produces no text,
            ' because only the IsActive flags are compared.
            If DS(i).LineLoads(i6).IsActive(i1) <> DS(i).LineLoads(i6).IsActive(i1 - 1) Then
                If DS(i).LineLoads(i6).IsActive(i1) = True Then
                    b = "ADD Line Load: " + CStr(i6) + ", qZ= " + CStr(Math.Round(DS(i).LineLoads(i6).PzLoads(i1), 3)) + " qX= " + CStr(Math.Round(DS(i).LineLoads(i6).PxLoads(i1), 3))
                Else
                    b = "REMOVE Line Load: " + CStr(i6)
                End If
            End If
        End If


        If b <> "" Then
            Get_LineLoadStageTreeText = b
        End If
    End Function

End Module
