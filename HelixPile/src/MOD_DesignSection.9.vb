' Sets the language of the result diagram series titles, and draws a legend for only the series
' that are selected and allowed. It also applies stage add, delete and insert edits across a group
' of linked design sections, and builds default stage settings for a new design section. Each
' group-wide stage edit first finds the children of the chosen section and resolves its parent. It
' then overwrites each child from the parent and applies the same stage change to every child and
' to the parent. The single-section overloads clear calculated results and recount Nstages from
' Stages.Count.
Imports System.Math
Partial Module MOD_DesignSection
    ''' <summary>
    ''' Lnumber 1 selects the Italian strings, and any other value selects the English ones. Only
    ''' indexes 0-4, 6-10, 23, 24 and 26-34 are written, so entries such as 5, 11-22 and 25 keep
    ''' their current text. MyDS must reach index 34. Otherwise the out-of-range error is swallowed
    ''' by the Try, and every assignment after the failing one is skipped.
    ''' </summary>
    Public Function ResetResultDataSeriesSettingsLanguage(ByRef MyDS() As GraphDrawing2.SeriesStyle, ByRef Lnumber As Integer)
        Try
            Dim i As Integer
            '1===================================================================
            Select Case Lnumber
                Case Is = 1
                    '1000 ---------------------------------
                    i = 0
                    MyDS(i).Title = "Sforzi efficaci orizzontali"
                    MyDS(i).Subtitle = "Terreno sh'"

                    '2 --------------------------------------
                    i = 1
                    MyDS(i).Title = "Sforzi totali verticali"
                    MyDS(i).Subtitle = "Terreno svt"

                    '3 ---------------------------
                    i = 2
                    MyDS(i).Title = "Sforzi efficaci verticali"
                    MyDS(i).Subtitle = "Terreno sv'"

                    '5000 ----------------------------------------
                    i = 3
                    MyDS(i).Title = "Sforzi totali netti (fattorizzati)"
                    MyDS(i).Subtitle = "Netti or. WL"

                    '6000 -----------------------------------------
                    i = 4
                    MyDS(i).Title = "Pressioni dell'acqua nette fatorrizzate"
                    MyDS(i).Subtitle = "Acqua uNet"

                    '6.5 -----------------------------------------
                    i = 6
                    MyDS(i).Title = "Pressioni dell'acqua"
                    MyDS(i).Subtitle = "Acqua u"


                    '7000 -------------------------
                    i = 7
                    MyDS(i).Title = "Sovraccarico"
                    MyDS(i).Subtitle = "Sovr. q"


                    '8.5-----------------------------------------------------------------
                    i = 8
                    MyDS(i).Title = "Momenti flettenti"
                    MyDS(i).Subtitle = "Momento"

                    '9 ----------------------------------------------
                    i = 9
                    MyDS(i).Title = "Azioni taglianti"
                    MyDS(i).Subtitle = "Taglio"

                    '10--------------------------------------------
                    i = 10
                    MyDS(i).Title = "Spostamenti"
                    MyDS(i).Subtitle = "Paratia Dx"

                    '================================================
                    i = 23
                    MyDS(i).Title = "Pressioni sismiche"
                    MyDS(i).Subtitle = "Sisma"

                    '================================================
                    i = 24
                    MyDS(i).Title = "Cedimenti"
                    MyDS(i).Subtitle = "Cedimento Dz"

                    '================================================
                    i = 26
                    MyDS(i).Title = "Momento resistente"
                    MyDS(i).Subtitle = "Paratia Mcap"

                    '================================================
                    i = 27
                    MyDS(i).Title = "Capacita' a taglio"
                    MyDS(i).Subtitle = "Paratia Vcap"
                    '================================================

                    i = 28
                    MyDS(i).Title = "Azione assiale (+comp.)"
                    MyDS(i).Subtitle = "Assiale (+comp.)"

                    '================================================
                    i = 29
                    MyDS(i).Title = "Gradiente idraulico"
                    MyDS(i).Subtitle = "iHYD"


                    '================================================
                    i = 30
                    MyDS(i).Title = "Tasso di sfruttamento combinato"
                    MyDS(i).Subtitle = "Paratia comb."

                    '================================================
                    i = 31
                    MyDS(i).Title = "Tasso di sfruttamento momento"
                    MyDS(i).Subtitle = "Momento RAT."

                    '================================================
                    i = 32
                    MyDS(i).Title = "Tasso di sfruttamento taglio"
                    MyDS(i).Subtitle = "Taglio RAT."

                    ' Indexes 33 and 34 get the same English strings in both branches.
                    i = 33
                    MyDS(i).Title = "Ultimate cumulative axial geotech capacity (comp)"
                    MyDS(i).Subtitle = "Cap.geo.ULT (+Comp)"


                    i = 34
                    MyDS(i).Title = "Design cumulative axial geotech capacity (comp)"
                    MyDS(i).Subtitle = "Cap.geo.DES (+Comp)"

                ' Covers every Lnumber other than 1, including 0 and negative values.
                Case Else
                    '1000 ---------------------------------
                    i = 0
                    MyDS(i).Title = "Effective hor. soil pressures"
                    MyDS(i).Subtitle = "Soil sh'"

                    '2 --------------------------------------
                    i = 1
                    MyDS(i).Title = "Total vertical soil pressures"
                    MyDS(i).Subtitle = "Soil svt"

                    '3 ---------------------------
                    i = 2
                    MyDS(i).Title = "Effective vertical soil pressures"
                    MyDS(i).Subtitle = "Soil sv'"

                    '5000 ----------------------------------------
                    i = 3
                    MyDS(i).Title = "Net total wall pressures (factored)"
                    MyDS(i).Subtitle = "Net hor. WL"

                    '6000 -----------------------------------------
                    i = 4
                    MyDS(i).Title = "Net Factored Water Pressures"
                    MyDS(i).Subtitle = "Water uNet"

                    '6.5 -----------------------------------------
                    i = 6
                    MyDS(i).Title = "Water Pressures"
                    MyDS(i).Subtitle = "Water u"


                    '7000 -------------------------
                    i = 7
                    MyDS(i).Title = "Surcharge"
                    MyDS(i).Subtitle = "Sur. q"


                    '8.5-----------------------------------------------------------------
                    i = 8
                    MyDS(i).Title = "Wall Bending"
                    MyDS(i).Subtitle = "Moment"

                    '9 ----------------------------------------------
                    i = 9
                    MyDS(i).Title = "Wall Shear"
                    MyDS(i).Subtitle = "Shear"

                    '10--------------------------------------------
                    i = 10
                    MyDS(i).Title = "Wall Displacement"
                    MyDS(i).Subtitle = "Wall Dx"


                    '================================================
                    i = 23
                    MyDS(i).Title = "Seismic pressures"
                    MyDS(i).Subtitle = "EQ."

                    '================================================
                    i = 24
                    MyDS(i).Title = "Pile head settlement"
                    MyDS(i).Subtitle = "Settlement y"

                    '================================================
                    i = 26
                    MyDS(i).Title = "Axial load"
                    MyDS(i).Subtitle = "Axial load"

                    '================================================
                    i = 27
                    MyDS(i).Title = "Shear capacity"
                    MyDS(i).Subtitle = "Wall Vcap"
                    '================================================

                    i = 28
                    MyDS(i).Title = "Axial design capacity (+comp)"
                    MyDS(i).Subtitle = "Cap.geo.DES (+Comp)"

                    '================================================
                    i = 29
                    MyDS(i).Title = "Hydraulic Gradient"
                    MyDS(i).Subtitle = "iHYD"


                    '================================================
                    i = 30
                    MyDS(i).Title = "Combined wall check ratio"
                    MyDS(i).Subtitle = "Wall comb."

                    '================================================
                    i = 31
                    MyDS(i).Title = "Moment wall check ratio"
                    MyDS(i).Subtitle = "Moment RAT."

                    '================================================
                    i = 32
                    MyDS(i).Title = "Shear wall check ratio"
                    MyDS(i).Subtitle = "Shear RAT."

                    i = 33
                    MyDS(i).Title = "Ultimate cumulative axial geotech capacity (comp)"
                    MyDS(i).Subtitle = "Cap.geo.ULT (+Comp)"


                    i = 34
                    MyDS(i).Title = "Design cumulative axial geotech capacity (comp)"
                    MyDS(i).Subtitle = "Cap.geo.DES (+Comp)"

            End Select
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Builds a second mask, DRB2, with the series that may appear in the legend, then draws the
    ''' legend only if at least one qualifying main series is on. Position depends on AllignToBottom
    ''' and DoNotDrawOnRightB. DRB is changed for the caller: its index 27 is rewritten below. DRB
    ''' must reach index 48, or the swallowed exception means no legend is drawn.
    ''' </summary>
    Public Sub DrawDesignSectionResultLegend(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyWidth As Integer, ByRef DRB() As Boolean, ByRef MyDS() As GraphDrawing2.SeriesStyle, ByRef AllignToBottom As Boolean, ByRef MyFont As System.Drawing.Font, ByRef DoNotDrawOnRightB As Boolean, ByRef Xaddition As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim DrawALegend As Boolean
        ' DRB2 starts all False with the same bounds as DRB, so a series appears only if a rule
        ' below turns it on.
        Dim DRB2(0 To DRB.GetUpperBound(0)) As Boolean
        Try
            ' Each plain diagram flag is copied across and marks that a legend is needed.
            If DRB(0) = True Then DRB2(0) = True : DrawALegend = True  'Soil sh'
            If DRB(1) = True Then DRB2(1) = True : DrawALegend = True  'Soil svt
            If DRB(2) = True Then DRB2(2) = True : DrawALegend = True ''Soil sv'
            If DRB(3) = True Then DRB2(3) = True : DrawALegend = True ''Net hor WL
            If DRB(4) = True Then DRB2(4) = True : DrawALegend = True ''Water uNet
            If DRB(6) = True Then DRB2(6) = True : DrawALegend = True ''Water u
            If DRB(7) = True Then DRB2(7) = True : DrawALegend = True ''Surcharge q
            If DRB(26) = True Then DRB2(26) = True : DrawALegend = True ''Moment Resisten capacity
            ' Shear capacity (27) is cleared in the caller's array and set again only when shear
            ' is shown and the global Show_CapacityV is on. It therefore never appears without the
            ' shear diagram.
            DRB(27) = False
            If DRB(9) = True Then
                DRB2(9) = True
                If ModMain.Show_CapacityV = True Then DRB(27) = True
                DRB2(27) = DRB(27)
                DrawALegend = True ''Shear
            End If
            If DRB(10) = True Then DRB2(10) = True : DrawALegend = True ''Wall displacement
            If DRB(23) = True Then DRB2(23) = True : DrawALegend = True  'Seismic pressures
            If DRB(24) = True Then
                DRB2(24) = True : DrawALegend = True  'Settlement y
                ' The load test series (36) is first tied to settlement, but the block further
                ' down decides its final value.
                If DRB(36) = True Then DRB2(36) = True
            End If
            If DRB(28) = True Then
                DRB2(28) = True
                ' With piles enabled, the ultimate and design capacity series 33 and 34 are shown
                ' alongside axial load. They do not set DrawALegend on their own.
                If EnablePiles = True Then DRB2(33) = True
                If EnablePiles = True Then DRB2(34) = True
                ' 41 follows the caller's flag as-is, but only when axial load is shown.
                DRB2(41) = DRB(41)
                DrawALegend = True  'Axial LOad
            End If
            If DRB(29) = True Then DRB2(29) = True : DrawALegend = True  'Water Hydrolic Gradient
            ' The three ratio series need both their own flag and the global
            ' Show_WallRatiosAsDiagrams switch.
            If Show_WallRatiosAsDiagrams = True Then
                If DRB(30) = True Then DRB2(30) = True : DrawALegend = True  'Combined wall ratio
                If DRB(31) = True Then DRB2(31) = True : DrawALegend = True  'Moment usage ratio
                If DRB(32) = True Then DRB2(32) = True : DrawALegend = True  'Shear usage ratio
            End If
            ' This overrides the value set with settlement above. When 36 is requested, it is
            ' shown only if the first stage has a LoadTestIndex of 0 or more and LoadTestRecords
            ' exists. This holds even when settlement is off.
            If DRB(36) = True Then
                DRB2(36) = False
                If DS.Stages(0).LoadTestIndex >= 0 Then
                    If MOD_LoadTest.LoadTestRecords Is Nothing = False Then
                        DRB2(36) = True
                    End If
                End If
            End If
            If DRB(37) = True Then DRB2(37) = True : DrawALegend = True  'ULT Cumulative axial geo tech capacity
            If DRB(38) = True Then DRB2(38) = True : DrawALegend = True  'Design Cumulative axial geo tech capacity
            ' Helical series depend on the first anchor entry being helical, so DS.Anchors3 must
            ' have an element 0. Torque (40) is shown only together with the capacities (39).
            If DS.Anchors3(0).IsHelical = True Then
                If DRB(39) = True Then
                    DRB2(39) = True : DrawALegend = True  'Helical capacities
                    If DRB(40) = True Then DRB2(40) = True : DrawALegend = True  'Helical torque
                End If
            End If
            ' 42, 44 and 48 pass through but never set DrawALegend, so on their own they do not
            ' cause a legend to be drawn.
            If DRB(42) = True Then DRB2(42) = True
            If DRB(44) = True Then DRB2(44) = True
            If DRB(48) = True Then DRB2(48) = True

            Dim Yo2 As Integer = Yo + 20


            If DrawALegend = True Then

                If AllignToBottom = True Then
                    ' Moves the legend's Y to the bottom of the plot area. For example, Yo=50,
                    ' YScale=2 and Ymax-Ymin=100 give 50+200-10=240.
                    Yo2 = CInt(Yo + MyG.YScale * (MyG.Ymax - MyG.Ymin) - 10)
                End If
                If DoNotDrawOnRightB = False Then
                    ' Right-hand placement takes X from the plot's right edge: Xo +
                    ' XScale*(Xmax-Xmin) - 20 + Xaddition. For example, Xo=40, XScale=3 and a
                    ' range of 100 give 320 plus Xaddition. The other branch places it at Xo+20.
                    GraphDrawing2.DrawLegendAtXY_Custom(g, Xo, Yo, MyG, MyDS, CInt(Xo + MyG.XScale * (MyG.Xmax - MyG.Xmin) - 20 + Xaddition), Yo2, DRB2, False, True, AllignToBottom, MyFont)
                Else
                    GraphDrawing2.DrawLegendAtXY_Custom(g, Xo, Yo, MyG, MyDS, Xo + 20, Yo2, DRB2, False, False, AllignToBottom, MyFont)

                End If


            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Appends a stage to the section group that contains nSection. MyChildren lists the child
    ''' indexes and A is the parent index, so the edit always starts from the parent even if a child
    ''' was selected. Stage names are examined only after every section has its new stage.
    ''' </summary>
    Public Sub AddStageDS(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef nSection As Integer)
        Dim i As Integer, Icur As Integer
        Dim MyChildren() As Integer, A As Integer
        FindAllChildrenIndexes(MyChildren, nSection)
        A = GetMyDSparent(DS, nSection)

        '2. add stage to all the children
        If MyChildren Is Nothing = False Then
            For i = 0 To MyChildren.GetUpperBound(0)
                ' Each child is wrapped in its own Try. A failing child is skipped silently, the
                ' loop goes on, and the parent still receives the stage.
                Try
                    Icur = MyChildren(i)
                    ' The child is overwritten from the parent before the stage is appended, so
                    ' parent and children get the same edit from the same starting data.
                    Copy_DesignSection(DS(A), DS(Icur), True, True, True, True, True, True, False, False, False, False)
                    AddStageDS(DS(Icur))
                Catch ex As Exception
                End Try
            Next
        End If
        '3. add a new stage to the main selected design section
        AddStageDS(DS(A))

        '5. examine name of stages
        DS(A).ExamineStageNames()
        '6. examine name of stages in all the children
        If MyChildren Is Nothing = False Then
            For i = 0 To MyChildren.GetUpperBound(0)
                Icur = MyChildren(i)
                DS(Icur).ExamineStageNames()
            Next
        End If


    End Sub



    ''' <summary>
    ''' Clears calculated results, syncs Nstages to the last stage index, appends at index
    ''' Nstages+1, then recounts and makes the new stage current. For example, 3 stages give Nstages
    ''' 2, the add happens at 3, and afterwards Nstages and CurrentStage are both 3.
    ''' </summary>
    Public Sub AddStageDS(ByRef DS As SummaryTableBuilder.DesignSection)
        ResetCalculatedDesignSection(DS, False)
        DS.Nstages = DS.Stages.Count - 1
        DS.AddStage(DS.Stages, DS.Nstages + 1)
        DS.Nstages = DS.Stages.Count - 1
        DS.CurrentStage = DS.Nstages
    End Sub
    ''' <summary>
    ''' Removes stage MyN from the parent and every child of nSection's group. Each child is first
    ''' refreshed from the parent. When ResetStageCur is True, each CurrentStage is clamped to the
    ''' new last index. For example, CurrentStage 4 with 4 stages left becomes 3.
    ''' </summary>
    Public Sub DeleteStageDS(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef nSection As Integer, ByRef MyN As Integer, ByRef ResetStageCur As Boolean)
        Dim i As Integer, Icur As Integer
        Dim MyChildren() As Integer, A As Integer
        FindAllChildrenIndexes(MyChildren, nSection)
        A = GetMyDSparent(DS, nSection)

        '2. delete stage from all the children
        If MyChildren Is Nothing = False Then
            For i = 0 To MyChildren.GetUpperBound(0)
                Try
                    Icur = MyChildren(i)
                    Copy_DesignSection(DS(A), DS(Icur), True, True, True, True, True, True, False, False, False, False)
                    ' Calls the single-section overload, which also clears this child's calculated
                    ' results.
                    DeleteStageDS(DS(Icur), MyN)
                    If ResetStageCur = True Then
                        DS(Icur).CurrentStage = Math.Min(DS(Icur).CurrentStage, DS(Icur).Stages.Count - 1)
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        '3. delete the stage from the main selected design section
        DeleteStageDS(DS(A), MyN)
        If ResetStageCur = True Then
            DS(A).CurrentStage = Math.Min(DS(A).CurrentStage, DS(A).Stages.Count - 1)
        End If
    End Sub
    ''' <summary>
    ''' Clears the global IsCalculated flag, deletes stage MyN, then resets results and recounts
    ''' Nstages from Stages.Count.
    ''' </summary>
    Public Sub DeleteStageDS(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer)
        Dim i As Integer
        IsCalculated = False
        Try
            DS.Nstages = DS.Stages.Count - 1
            i = DS.Nstages
            DS.DeleteStage(DS.Stages, MyN)


        Catch ex As Exception
            ' A failed delete is reported in a message box and the routine carries on.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR DELETING STAGE")
        End Try
        ' Runs whether or not the delete succeeded, so Nstages always matches Stages.Count - 1 on
        ' exit.
        ResetCalculatedDesignSection(DS, False)
        DS.Nstages = DS.Stages.Count - 1

    End Sub
    ''' <summary>
    ''' Inserts a stage at position MyN in every child and then in the parent, clearing calculated
    ''' results in each section. Stage names are then examined. Unlike the append path, this routine
    ''' itself sets neither CurrentStage nor Nstages.
    ''' </summary>
    Public Sub InsertStageDS(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef nSection As Integer, ByRef MyN As Integer)
        Dim i As Integer, Icur As Integer
        Dim MyChildren() As Integer, A As Integer
        FindAllChildrenIndexes(MyChildren, nSection)
        A = GetMyDSparent(DS, nSection)

        '2. insert stage in all the children
        If MyChildren Is Nothing = False Then
            For i = 0 To MyChildren.GetUpperBound(0)
                Try
                    Icur = MyChildren(i)
                    ' Same copy-before-edit order as the add and delete paths, so children end up
                    ' matching the parent's stage layout.
                    Copy_DesignSection(DS(A), DS(Icur), True, True, True, True, True, True, False, False, False, False)
                    DS(Icur).InsertStage(DS(Icur).Stages, MyN)
                    ResetCalculatedDesignSection(DS(Icur), False)
                Catch ex As Exception
                End Try
            Next
        End If
        '3. insert a new stage in the main selected design section
        DS(A).InsertStage(DS(A).Stages, MyN)
        ResetCalculatedDesignSection(DS(A), False)

        '5. examine name of stages
        DS(A).ExamineStageNames()
        '6. examine name of stages in all the children
        If MyChildren Is Nothing = False Then
            For i = 0 To MyChildren.GetUpperBound(0)
                Icur = MyChildren(i)
                DS(Icur).ExamineStageNames()
            Next
        End If


    End Sub

    ''' <summary>
    ''' Fills ST with default stage settings for DS and returns the last stage index in Nstages1. I1
    ''' is 0 on every path, so ST holds exactly one stage and Nstages1 ends as 0. A first loop
    ''' builds geometry and a second applies analysis defaults. The section's statistical settings
    ''' are also reset.
    ''' </summary>
    Public Sub SetUpDefaultStages(ByRef ST() As StageListHelpers.StageSettings, ByRef Nstages1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim UCF As Double
        I1 = 0

        Nstages1 = 0
        If VersionDemo = True Then
            I1 = 0
            Nstages1 = I1
        End If
        ' ST is rebuilt from scratch, so any stages passed in are discarded.
        ReDim ST(0 To I1)
        For i = 0 To I1
            ST(i) = New StageListHelpers.StageSettings
            ReDim ST(i).LeftSurface(0 To 3)
            ST(i).Name = "Stage " & i
            ' The ground line is four points from ProjectInfo.Left to Right, all at the elevation
            ' of layer index 1 of the boring that DS.BoringIndex points to. That boring must have
            ' at least two layers.
            ST(i).LeftSurface(0).X = DS.ProjectInfo.Left
            ST(i).LeftSurface(0).Y = MOD_3D_Project.Project3D.Borings(DS.BoringIndex).Layers(1).EL
            ' The inner points sit at thirds of the width, rounded to 2 decimals. For example,
            ' Left=-30 and Right=30 give a width of 60, which puts them at -10 and 10.
            ST(i).LeftSurface(1).X = Math.Round((DS.ProjectInfo.Right - ST(i).LeftSurface(0).X) / 3 + ST(i).LeftSurface(0).X, 2)
            ST(i).LeftSurface(2).X = Math.Round((DS.ProjectInfo.Right - ST(i).LeftSurface(0).X) * 2 / 3 + ST(i).LeftSurface(0).X, 2)
            ST(i).LeftSurface(3).X = DS.ProjectInfo.Right
            ST(i).LeftSurface(1).Y = ST(i).LeftSurface(0).Y
            ST(i).LeftSurface(2).Y = ST(i).LeftSurface(0).Y
            ST(i).LeftSurface(3).Y = ST(i).LeftSurface(0).Y
            ST(i).UseReferenceFactors = False
            ' Each stage gets its own settings object built from the project-wide GeneralInfo. The
            ' second loop recreates it if it is still Nothing.
            ST(i).GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo)
        Next

        If VersionDemo = True Then
            I2 = 2
            If I2 <= Nstages1 Then
                ST(I2).LeftSurface(2).X = -12
                ST(I2).LeftSurface(2).Y = ST(I2).LeftSurface(2).Y + 10
                ST(I2).LeftSurface(1).Y = ST(I2).LeftSurface(2).Y
                ST(I2).LeftSurface(0).Y = ST(I2).LeftSurface(2).Y
                I2 = 3
                If I2 <= Nstages1 Then
                    ST(I2).LeftSurface(0).Y = ST(I2).LeftSurface(0).Y
                    ST(I2).LeftSurface(1).Y = ST(I2).LeftSurface(1).Y
                    I2 = 4
                    If I2 <= Nstages1 Then
                        ST(I2).LeftSurface(0).Y = ST(I2).LeftSurface(0).Y + 15
                        ST(I2).LeftSurface(1).Y = ST(I2).LeftSurface(1).Y + 15
                    End If
                End If

            End If
        End If

        ' Applies the default analysis options to every stage from 0 to Nstages1.
        For i = 0 To Nstages1
            ' MultCode is replaced with a single disabled entry for code index 0.
            ST(i).MultCode = New List(Of StageListHelpers.SoilCodeEntry)
            ST(i).MultCode.Add(New StageListHelpers.SoilCodeEntry With {.CodeIndex = 0, .Enabled = False})
            ST(i).SurfaceLineList.Clear()
            If ST(i).GeneralInfo Is Nothing = True Then ST(i).GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo)
            ST(i).GeneralInfo.FS_HelicalBearing = 2
            ST(i).GeneralInfo.FS_HelicalShaft = 2

            ST(i).UseConventional = True
            ' UseSprings is assigned again at the end of this loop, and that later value is the
            ' one that remains.
            ST(i).UseSprings = True
            ST(i).UseFE = False


            ST(i).Drive_Ka = True
            ST(i).Drive_Ko = False
            ST(i).Drive_Peck = False

            ST(i).Drive_KaTrapezoid = False
            ST(i).Drive_Ka_Mult = 1.3
            ST(i).Drive_Ka_Htri = 25
            ST(i).Drive_TwoStep_Rect = False
            ST(i).Drive_Custom = False

            ' Unit system 1 uses the literal pair 0.024 and 0.012. Other systems take 9.58/2.54
            ' and 4.79/2.54, scale them by UCF, the ratio of UnitConvert(1) to
            ' UnitConvert(UnitSystem-1) SectionModulus factors, and round to 2 decimals. With
            ' UCF=1 this gives 3.77 and 1.89. In both branches RM2 is half of RM1 before rounding.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
                ST(i).Drive_TwoStep_RM1 = 0.024
                ST(i).Drive_TwoStep_RM2 = 0.012
            Else
                UCF = (UnitConvert(1).SectionModulus) / (UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).SectionModulus)
                ST(i).Drive_TwoStep_RM1 = Math.Round(9.58 / 2.54 * UCF, 2)
                ST(i).Drive_TwoStep_RM2 = Math.Round(4.79 / 2.54 * UCF, 2)
            End If
            ST(i).Drive_Zero_BelowSubgrade = False
            ST(i).Drive_ForceKaBelowSubgrade = False

            ST(i).Resist_Ko = False
            ST(i).Resist_Kp = True
            ST(i).Resist_Ko_Custom = False
            ST(i).Resist_Ko_M = 1.5
            ST(i).Resist_KpDIV = 1.5

            ST(i).Resist_KpMult = False
            ST(i).Resist_CaquotEquation = False

            ST(i).FreeEarth = True
            ST(i).FixedEarth = False

            ST(i).Multi_Auto = False
            ST(i).Multi_Fixed = True
            ST(i).Mutli_PreviousDx = False

            ST(i).Use_FS_PAS = True
            ST(i).Use_FS_ROT = True
            ST(i).Use_FS_Embed = True

            ST(i).UseWallFRA = False
            ST(i).UseWallFRP = False
            ST(i).UseWallKaC = False
            ST(i).UseWallKpC = False
            ST(i).UseWallAxial = False

            ST(i).UseWallFS = True
            ST(i).FS_STR_Wall = 1.7

            ST(i).EQ_Use = False
            ST(i).EQ_ax = 0
            ST(i).EQ_az = 0
            ST(i).EQ_Method = 0
            ST(i).EQ_CodeIndex = 0
            ST(i).EQ_B = 0.75
            ST(i).EQ_St = 1


            ST(i).Clough_Calculate = True

            ST(i).Calculate_BasalFS = True

            ST(i).mElasticLoads = 1


            ' Stages are scheduled back to back from today: stage i starts 30*i days ahead and
            ' ends 30 days after its start, so stage 0 runs from today to today+30.
            ST(i).Stage_StartDate = Today.Date.AddDays(30 * i)
            ST(i).Stage_Duration = 30
            ST(i).Stage_EndDate = ST(i).Stage_StartDate.AddDays(30)
            ST(i).Stage_Overlap = 0
            ST(i).EQ_Fo = 0

            ST(i).EQ_R = 1
            ST(i).EQ_Gamma = 1
            ST(i).EQ_S = 1
            ST(i).EQ_DXallowDes = 0
            ST(i).EQ_aHbase = 0
            ST(i).EQ_aMax = 0
            ST(i).EQ_vMax = 0
            ST(i).EQ_VmaxByAmax = 0
            ST(i).EQ_Tc = 0
            ST(i).EQ_kFlag = 0
            ST(i).EQ_Kv_DH = 0
            ST(i).EQ_Kv_UH = 0
            ST(i).EQ_ZS = 0
            ST(i).EQ_Ubot = 0
            ST(i).EQ_Utop = 0
            ST(i).EQ_Zbot = 0
            ST(i).EQ_Ztop = 0
            ST(i).EQ_UseCodeAx = False
            ST(i).EQ_SoilType = "None"
            ST(i).EQ_WallIsRigid = False

            ST(i).EQ_ITA_alpha = 0
            ST(i).EQ_ITA_Us = 0
            ST(i).EQ_ITA_beta = 0


            ST(i).EQ_UseCustomHwall = False
            ST(i).EQ_UseWallInertia = False

            ST(i).IncludeInReport = True

            ST(i).UseNetWaterForceMethod = True

            ST(i).UndrainedAnalysis = 2
            ST(i).UseMaxPassivePressure = False
            ST(i).PassiveMaxPressure = 3

            ST(i).PARATIE_UseConventionalFS = False
            ST(i).STRIP_BETA = 45
            ST(i).UseWedgeOptimization = True
            ST(i).UseLowerLimit = False
            ST(i).UseUpperLimit = False
            ST(i).LimitValue6 = 0.25
            ST(i).LimitValue5 = 0.25
            ST(i).LimitValue2 = 1.25
            ST(i).LimitValue1 = 0.75
            ST(i).LimitValue4 = 1.25
            ST(i).LimitValue3 = 0.75

            ST(i).Use_UserTiebackSTRFS = False
            ST(i).FS_TiebackSTR = 0.6

            ST(i).UseDifferentCenterWaterEL = False
            ST(i).IncludeWallFrictionForClays = False

            ST(i).IncludeInReport = True

            ST(i).SlopeCharacterize = 0
            ST(i).FSslopeMinSuggested = -1

            ST(i).UseSprings = False


        Next
        ' Section-level statistical settings are reset: turned off, with 400 iterations and 95
        ' confidence.
        DS.STAT_Use = False
        DS.STAT_nITER = 400
        DS.STAT_Confidence = 95
        DS.STAT_AutoSTRconfidence = False

        ' In demo mode, the top is set 20 above the first stage's ground line. The Top value
        ' copied into Geometry and ProjectInfo is then read from MOD_3D_Project.GeneralInfo.
        If VersionDemo = True Then
            MOD_3D_Project.Project3D.GeneralInfo.Top = ST(0).LeftSurface(0).Y + 20
            DS.Geometry.Top = MOD_3D_Project.GeneralInfo.Top
            DS.ProjectInfo.Top = MOD_3D_Project.GeneralInfo.Top
        End If

    End Sub


End Module
