Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Fills six parallel arrays with load combinations for support TS of MyFDN. Each array is
    ''' redimensioned to nSI+1 entries, so any previous contents are dropped, and every entry that
    ''' is not set stays 0. Only indices 0–8 are written, plus 9–10 when IncludeMaxLoadCombs is
    ''' True. aM, aFx_Stab and aM_Stab are sized here but never filled. If the support is inactive,
    ''' all arrays come back zero-filled.
    ''' </summary>
    Public Sub DetermineSlabSupportCombinations(ByRef MyFDN As SoilReinforcement.Support, ByRef TS As Integer, ByRef aFx() As Double, ByRef aFy As Double(), ByRef aM As Double(), ByRef aFoS As Double(), ByRef aFx_Stab As Double(), ByRef aM_Stab As Double(), ByRef Y_at_Fy_Min_Sld As Double, ByRef X_at_Fx_Min_M_Stab As Double, IncludeMaxLoadCombs As Boolean)
        ' Upper bound, not length: 19 gives 20 slots, and 21 gives 22, covering the two extra
        ' global combinations added at the end.
        Dim nSI As Integer = 19
        If IncludeMaxLoadCombs Then nSI = 21
        Dim Z As Double = MyFDN.AuxValue11(TS)
        ReDim aFx(nSI), aFy(nSI), aM(nSI), aFoS(nSI), aFx_Stab(nSI), aM_Stab(nSI)
        ' On an inactive support the zero-filled arrays from the ReDim are the whole result.
        If MyFDN.IsActive(TS) Then
            Dim SI As Integer = 0
            aFx(SI) = 0
            ' A NaN value is replaced with 0 and written back into MyFDN, so the support object
            ' itself is changed. Every later use of AuxValue1, including the two max combinations,
            ' then sees 0.
            If Double.IsNaN(MyFDN.AuxValue1(TS)) Then
                MyFDN.AuxValue1(TS) = 0
            End If
            ' aFoS values are always scaled by Y_at_Fy_Min_Sld, and aFx/aFy values by
            ' X_at_Fx_Min_M_Stab.
            aFoS(SI) = MyFDN.AuxValue1(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = 0
            SI += 1
            ' Within each group of three, aFx steps through zero, the axial force, and the axial
            ' force times FS_ULT. For example, AxialForces=10, FS_ULT=1.5 and X_at_Fx_Min_M_Stab=2
            ' give 0, 20 and 30.
            aFx(SI) = MyFDN.AxialForces(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue1(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = 0
            SI += 1
            aFx(SI) = MyFDN.AxialForces(TS) * MyFDN.FS_ULT(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue1(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = 0

            SI += 1
            ' The second group (indices 3–5) repeats the three aFx steps but takes aFoS from
            ' AuxValue2 and aFy from AuxValue7.
            aFx(SI) = 0
            aFoS(SI) = MyFDN.AuxValue2(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue7(TS) * X_at_Fx_Min_M_Stab
            SI += 1
            aFx(SI) = MyFDN.AxialForces(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue2(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue7(TS) * X_at_Fx_Min_M_Stab
            SI += 1
            aFx(SI) = MyFDN.AxialForces(TS) * MyFDN.FS_ULT(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue2(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue7(TS) * X_at_Fx_Min_M_Stab

            SI += 1
            ' The third group (indices 6–8) uses AuxValue3 for aFoS and AuxValue8 for aFy.
            aFx(SI) = 0
            aFoS(SI) = MyFDN.AuxValue3(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue8(TS) * X_at_Fx_Min_M_Stab
            SI += 1
            aFx(SI) = MyFDN.AxialForces(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue3(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue8(TS) * X_at_Fx_Min_M_Stab
            SI += 1
            aFx(SI) = MyFDN.AxialForces(TS) * MyFDN.FS_ULT(TS) * X_at_Fx_Min_M_Stab
            aFoS(SI) = MyFDN.AuxValue3(TS) * Y_at_Fy_Min_Sld
            aFy(SI) = MyFDN.AuxValue8(TS) * X_at_Fx_Min_M_Stab

            Dim Mz = MyFDN.AuxValue11(TS)
            If IncludeMaxLoadCombs Then '.  Include the Global ULT Comb

                SI += 1
                ' Index 9 factors ReturnFmax(TS, True) by FS_ULT, and index 10 does the same with
                ' ReturnFmin(TS). Both reuse the first group's aFoS and set aFy to 0.
                aFx(SI) = (MyFDN.ReturnFmax(TS, True) * MyFDN.FS_ULT(TS)) * X_at_Fx_Min_M_Stab
                aFoS(SI) = MyFDN.AuxValue1(TS) * Y_at_Fy_Min_Sld
                aFy(SI) = 0

                SI += 1
                aFx(SI) = (MyFDN.ReturnFmin(TS) * MyFDN.FS_ULT(TS)) * X_at_Fx_Min_M_Stab
                aFoS(SI) = MyFDN.AuxValue1(TS) * Y_at_Fy_Min_Sld
                aFy(SI) = 0
            End If

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the tree from the project's design sections, sleeves (shown as soil layers) and
    ''' borings. Any exception is discarded, so the tree may be left partly updated with no signal
    ''' to the caller.
    ''' </summary>
    Public Sub Update_TreeALL(ByRef tree As TreeView, ByVal UDSB4Forms As Boolean, ByVal ProgCode As Integer, ByRef OnLoadingOfProgram As Boolean)
        Try

            Update_GenTree(tree, CountryLookup.Project3D.DesignSections, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D.Borings, UDSB4Forms, ProgCode, OnLoadingOfProgram)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the project tree. Root nodes 0 to 3 must already exist. vcode picks one branch to
    ''' rebuild: 0 design sections (Nodes(0)), 1 borings (Nodes(2)), 2 soil layers (Nodes(1)), 3
    ''' helical anchors (Nodes(3)). UDSB4Forms=True rebuilds all four. Each branch has its own Try,
    ''' so a failure in one does not stop the others.
    ''' </summary>
    Public Sub Update_GenTree(ByRef tree As TreeView, ByRef BMs() As DesignSection, ByRef Layers As List(Of EarthPressure.SoilLayer2),
                           ByRef Borings As List(Of BoringHelpers.Boring), ByVal UDSB4Forms As Boolean,
                           ByVal vcode As Integer, ByVal OnLoadingOfProgram As Boolean)

        With tree
            Try
                Dim N As Integer
                Dim Children As Integer
                ' If BMs is Nothing, this throws before Nodes(0) is cleared, and the outer Catch
                ' skips the whole design-section branch.
                N = BMs.GetUpperBound(0)
                Dim i As Integer
                '************DESIGN SECTIONS****************
                If UDSB4Forms Or vcode = 0 Then
                    Dim im As Integer
                    .Nodes(0).Nodes.Clear()

                    For i = 0 To N
                        .Nodes(0).Nodes.Add(BMs(i).Name)
                        im = .Nodes(0).ImageIndex
                        .Nodes(0).Nodes(i).ImageIndex = im
                        .Nodes(0).Nodes(i).SelectedImageIndex = im

                        ' The stage folder reports Count-1, but the loop below adds Count entries.
                        ' For example, 4 stages show "3 Calc Stages Created" with children
                        ' numbered 0) to 3).
                        Children = BMs(i).Stages.Count - 1
                        Dim text As String
                        ' UnitConversions.StageCount = 1 selects English labels; any other value
                        ' selects Spanish. The same test drives every localized label in this
                        ' method.
                        If UnitConversions.StageCount = 1 Then text = BMs(i).Stages.Count - 1 & " Calc Stages Created" Else text = BMs(i).Stages.Count - 1 & " Stages Creados"
                        .Nodes(0).Nodes(i).Nodes.Add(text)

                        ' Child positions under each section are fixed by insertion order: 0
                        ' stages, 1 stratigraphy, 2 loads, 3 footings. Later code addresses them
                        ' by these indices, so the Add calls must stay in this order.
                        .Nodes(0).Nodes(i).Nodes(0).ImageIndex = 76
                        .Nodes(0).Nodes(i).Nodes(0).SelectedImageIndex = 76

                        .Nodes(0).Nodes(i).ImageIndex = 5
                        .Nodes(0).Nodes(i).SelectedImageIndex = 5

                        ' An exception here stops the remaining stages of this section only; the
                        ' stratigraphy, loads and footings folders are still built.
                        Try
                            For j = 0 To Children
                                ' Placeholder stage names are replaced with numbered names in the
                                ' data itself, not only in the tree text.
                                If BMs(i).Stages(j).Name = "(New Design Stage)" Then
                                    If UnitConversions.StageCount = 1 Then BMs(i).Stages(j).Name = "Calc Stage " & j Else BMs(i).Stages(j).Name = "Etapa de Cálculo " & j
                                End If
                                text = j.ToString & ") " & BMs(i).Stages(j).Name
                                .Nodes(0).Nodes(i).Nodes(0).Nodes.Add(text)
                                .Nodes(0).Nodes(i).Nodes(0).Nodes(j).ImageIndex = 76
                                .Nodes(0).Nodes(i).Nodes(0).Nodes(j).SelectedImageIndex = 76

                                Update_GenTreeStageAssumptions(i, j, BMs, tree)

                            Next
                        Catch ex As Exception

                        End Try


                        If UnitConversions.StageCount <> 1 Then
                            text = "Estratigraphía"
                        Else
                            text = "Stratigraphy"
                        End If
                        .Nodes(0).Nodes(i).Nodes.Add(text)
                        im = 14
                        .Nodes(0).Nodes(i).Nodes(1).ImageIndex = im
                        .Nodes(0).Nodes(i).Nodes(1).SelectedImageIndex = im

                        Try
                            ' One node per anchor shows its pile Z rounded to 2 decimals. type is
                            ' always empty, so nothing follows the value.
                            Dim lastAnchor As Integer = BMs(i).Anchors3.Count - 1
                            For j = 0 To lastAnchor
                                Dim type As String = ""
                                Dim SType As String

                                ' Each anchor node reuses the stratigraphy folder's image (14).
                                im = .Nodes(0).Nodes(i).Nodes(1).ImageIndex
                                SType = j & ") z = " & Math.Round(BMs(i).Anchors3(j).MyPile.Z, 2) & type

                                .Nodes(0).Nodes(i).Nodes(1).Nodes.Add(SType)
                                .Nodes(0).Nodes(i).Nodes(1).Nodes(j).ImageIndex = im
                                .Nodes(0).Nodes(i).Nodes(1).Nodes(j).SelectedImageIndex = im
                            Next j
                        Catch ex As Exception

                        End Try


                        If UnitConversions.StageCount <> 1 Then
                            text = "Cargas"
                        Else
                            text = "Loads"
                        End If
                        .Nodes(0).Nodes(i).Nodes.Add(text)
                        im = 68
                        .Nodes(0).Nodes(i).Nodes(2).ImageIndex = im
                        .Nodes(0).Nodes(i).Nodes(2).SelectedImageIndex = im

                        Try


                            Dim lastAnchor As Integer = BMs(i).Anchors3.Count - 1

                            For j = 0 To lastAnchor
                                Dim SType As String

                                ' The first entry of AxialPrimary is clamped to zero or above.
                                ' Only the negative part of AxialSecondary is shown, as a
                                ' magnitude. For example, primary -3 shows 0, and secondary -2.456
                                ' shows 2.46, each followed by the stress unit.
                                SType = j & ") Sur Load = " & Math.Round(Math.Max(BMs(i).Anchors3(j).MyLoads.AxialPrimary(0), 0), 2) & CountryLookup.GeneralInfo.stress & ", " & Math.Round(Math.Abs(Math.Min(BMs(i).Anchors3(j).MyLoads.AxialSecondary(0), 0)), 2) & CountryLookup.GeneralInfo.stress

                                im = 68
                                .Nodes(0).Nodes(i).Nodes(2).Nodes.Add(SType)
                                .Nodes(0).Nodes(i).Nodes(2).Nodes(j).ImageIndex = im
                                .Nodes(0).Nodes(i).Nodes(2).Nodes(j).SelectedImageIndex = im
                            Next j


                        Catch ex As Exception

                        End Try

                        text = "Footings and Pile Caps"
                        .Nodes(0).Nodes(i).Nodes.Add(text)
                        im = 21
                        .Nodes(0).Nodes(i).Nodes(3).ImageIndex = im
                        .Nodes(0).Nodes(i).Nodes(3).SelectedImageIndex = im
                        Try
                            ' j starts at -1 and is incremented first, so Nodes(j) matches the
                            ' node just added. Display numbering is 1-based.
                            Dim j As Integer = -1
                            For Each Zapata In BMs(i).Footings
                                j += 1
                                Dim ZapName As String = ""
                                ' Footing nodes borrow the stratigraphy folder's image, so they
                                ' depend on Nodes(1) having been added above.
                                im = .Nodes(0).Nodes(i).Nodes(1).ImageIndex
                                Dim SType As String = j + 1 & ") " & Zapata.Name

                                .Nodes(0).Nodes(i).Nodes(3).Nodes.Add(SType)
                                .Nodes(0).Nodes(i).Nodes(3).Nodes(j).ImageIndex = im
                                .Nodes(0).Nodes(i).Nodes(3).Nodes(j).SelectedImageIndex = im

                                Dim PileNo As Integer = -1
                                For Each PL In Zapata.Piles
                                    PileNo += 1
                                    Dim SL As String
                                    ' Piles are numbered from 1 within each footing, with plan
                                    ' coordinates rounded to 3 decimals. The closing parenthesis
                                    ' after y is not added.
                                    SL = "Pile " & PileNo + 1 & ") " & PL.GetPileName & " (x = " & Math.Round(PL.Element.X, 3) & ", y = " & Math.Round(PL.Element.Y, 3)
                                    .Nodes(0).Nodes(i).Nodes(3).Nodes(j).Nodes.Add(SL)
                                    .Nodes(0).Nodes(i).Nodes(3).Nodes(j).Nodes(PileNo).ImageIndex = 14
                                    .Nodes(0).Nodes(i).Nodes(3).Nodes(j).Nodes(PileNo).SelectedImageIndex = 14
                                Next


                            Next
                        Catch ex As Exception

                        End Try
                    Next i
                End If
            Catch ex As Exception

            End Try

            '***********************Borings*********************
            Try
                If UDSB4Forms Or vcode = 1 Then
                    Try
                        ' The Clear runs in its own Try, but a missing Nodes(2) fails again on the
                        ' next line and is caught there, leaving the branch unbuilt.
                        .Nodes(2).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        Dim K1x As Integer = Borings.Count - 1
                        Dim im As Integer = .Nodes(2).ImageIndex
                        Dim i As Integer
                        For i = 0 To K1x
                            ' Boring labels use 0-based numbering, unlike footings and piles.
                            Dim t As String = i & ") " & Borings(i).Name
                            .Nodes(2).Nodes.Add(t)
                            .Nodes(2).Nodes(i).ImageIndex = im
                            .Nodes(2).Nodes(i).SelectedImageIndex = im
                        Next
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            '***********************Soil layers*********************
            Try
                If UDSB4Forms Or vcode = 2 Then
                    Try
                        .Nodes(1).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        Dim K1x As Integer = Layers.Count - 1
                        Dim im As Integer = .Nodes(1).ImageIndex
                        Dim i As Integer
                        For i = 0 To K1x
                            Dim s3 As String = ""
                            ' The suffix is left off when the description equals the same
                            ' placeholder text used for new design stages.
                            If Layers(i).Description <> "(New Design Stage)" Then s3 = " (CA: " & Layers(i).Description & ")"

                            Dim t As String = i & ") " & Layers(i).Name & s3
                            .Nodes(1).Nodes.Add(t)
                            .Nodes(1).Nodes(i).ImageIndex = im
                            .Nodes(1).Nodes(i).SelectedImageIndex = im
                        Next
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            '***********************Helical Anchors*********************
            Try
                If UDSB4Forms Or vcode = 3 Then
                    Try
                        .Nodes(3).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        ' Anchors come from the global HelicalAnchors array, not from a parameter.
                        ' If that array is Nothing, the exception is caught and the branch stays
                        ' cleared.
                        Dim K2x As Integer = CountryLookup.HelicalAnchors.GetUpperBound(0)
                        Dim im As Integer = .Nodes(3).ImageIndex
                        Dim i As Integer
                        For i = 0 To K2x
                            Dim t As String = i & ") " & CountryLookup.HelicalAnchors(i).Name
                            .Nodes(3).Nodes.Add(t)
                            .Nodes(3).Nodes(i).ImageIndex = im
                            .Nodes(3).Nodes(i).SelectedImageIndex = im

                        Next
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

        End With
    End Sub

End Module
