' Reads and writes the custom surface-line and pore-pressure-line blocks of a saved section's
' text, builds new surface line loads and surcharges, and keeps their per-stage arrays and
' elevations in step with the section's stages. Parsing moves a shared character cursor n through
' the text: a header line, a count line holding the highest index (-1 for none), a header plus
' body per item, then an end line, all ending in two-character CRLF. Surface loads get their
' elevations by linear interpolation on each stage's LeftSurface, so the stage list must be in
' place before loads are added or adjusted. The rest resizes or removes per-stage data for loads
' and supports, draws an excavation outline and checks whether any result display is switched on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports System.Drawing
Imports System
Partial Module MOD_DesignSection
#Region "Load Dialog Custom surface lines"

    ''' <summary>
    ''' Parses the surface-line block starting at cursor n and leaves n past its end line. Example
    ''' with DIVS "," and text "* HDR" CRLF "True,1" CRLF from n=0: the header is skipped (n=7), the
    ''' flag "True" ends at index 11 (n=12), the count "1" is read (n=15), so NL=1 and two lines
    ''' (indices 0 and 1) are loaded.
    ''' </summary>
    Public Sub StringToCustomSurfaceLines(ByRef e As String, ByRef n As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DIVS As String, ByRef MyVER As Double)
        Dim ir, idot, NL As Integer
        Dim MyV As String
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        n += MyV.Length + 2
        ir = e.IndexOf(DIVS, n)
        MyV = e.Substring(n, ir - n)
        ' The flag and the count share one line; the +1 below steps over the divider, so DIVS is
        ' taken to be one character long.
        DS.UseCustomLineMode = CBool(MyV)
        n += MyV.Length + 1
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        NL = CInt(MyV)
        n += MyV.Length + 2
        DS.SurfaceLines.Clear()
        ' A negative count turns custom line mode off even if the flag said True, and only the end
        ' line is skipped.
        If NL < 0 Then
            DS.UseCustomLineMode = False
            ir = e.IndexOf(ControlChars.NewLine, n)
            MyV = e.Substring(n, ir - n)
            n += MyV.Length + 2
            Exit Sub
        End If
        For idot = 0 To NL
            DS.SurfaceLines.Add(New SurfaceLine)
            ir = e.IndexOf(ControlChars.NewLine, n)
            ' Skips the per-line header before the cursor is handed to SurfaceLine.FromString for
            ' the line body.
            MyV = e.Substring(n, ir - n)
            n += MyV.Length + 2
            DS.SurfaceLines(idot).FromString(e, DIVS, n, MyVER)
        Next idot
        ' Consumes the end line so the next block's reader starts on its own header.
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        n += MyV.Length + 2
    End Sub
#End Region
#Region "Load Dialog Custom pore pressure lines"
    ''' <summary>
    ''' Produces the text that StringToCustomPorePressureLines reads: header, highest index, a
    ''' header plus body for each AlternateSurfaceLine, then the end line, each ending in vbCrLf.
    ''' </summary>
    Public Function CustomPorePressureLinesToString(ByRef DS As SummaryTableBuilder.DesignSection, ByRef DIVS As String, ByRef MyVER As Double) As String
        Dim stmp As String
        Dim i, n As Integer
        CustomPorePressureLinesToString = vbNullString
        CustomPorePressureLinesToString &= "* CUSTOM PORE PRESSURE LINE DATA" & vbCrLf
        If DS.AlternateSurfaceLines Is Nothing Then
            ' A missing list and an empty list both write -1, which the reader takes as "no
            ' lines".
            n = -1
        Else
            n = DS.AlternateSurfaceLines.Count - 1
        End If
        CustomPorePressureLinesToString &= CStr(n) & vbCrLf
        If n >= 0 Then
            For i = 0 To n
                CustomPorePressureLinesToString &= "* PORE PRESSURE LINE " & CStr(i) & vbCrLf
                stmp = DS.AlternateSurfaceLines(i).ToString(DIVS, MyVER)
                CustomPorePressureLinesToString &= stmp
            Next i
        End If
        CustomPorePressureLinesToString &= "*END CUSTOM PORE PRESSURE LINE DATA" & vbCrLf
    End Function
    ''' <summary>
    ''' Reads the block written by CustomPorePressureLinesToString; unlike the surface-line block,
    ''' the count line carries no mode flag.
    ''' </summary>
    Public Sub StringToCustomPorePressureLines(ByRef e As String, ByRef n As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DIVS As String, ByRef MyVER As Double)
        Dim ir, idot, NL As Integer
        Dim MyV As String
        ' Files with a version below 8.177 have no such block, so n is left where it was and the
        ' existing lines are kept.
        If MyVER < 8.177 Then Exit Sub
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        n += MyV.Length + 2
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        NL = CInt(MyV)
        n += MyV.Length + 2
        DS.AlternateSurfaceLines.Clear()
        If NL < 0 Then
        Else
            ' NL is the highest index, so NL=2 loads three lines.
            For idot = 0 To NL
                DS.AlternateSurfaceLines.Add(New SurfaceLine)
                ir = e.IndexOf(ControlChars.NewLine, n)
                MyV = e.Substring(n, ir - n)
                n += MyV.Length + 2
                DS.AlternateSurfaceLines(idot).FromString(e, DIVS, n, MyVER)
            Next idot
        End If
        ' Consumed for both negative and non-negative counts, so n always ends past the end line.
        ir = e.IndexOf(ControlChars.NewLine, n)
        MyV = e.Substring(n, ir - n)
        n += MyV.Length + 2
    End Sub
#End Region
#Region "line load"
        ''' <summary>
        ''' Appends one surface line load at MyX1 with the same horizontal and vertical load in
        ''' every stage, places it on each stage's ground and switches it on from the current stage
        ''' through the last.
        ''' </summary>
        Public Sub AddNewSurfaceLineLoad(ByRef MyL As List(Of LineLoads.LineLoad), ByVal FirstLoad As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
            ' Nstages is refreshed as the highest stage index so the per-stage arrays below get
            ' one entry per stage.
            MOD_3D_Project.Project3D.DesignSections(nSectionCur).Nstages = MOD_3D_Project.Project3D.DesignSections(nSectionCur).Stages.Count - 1
            Dim idot, inew As Integer
            Dim nStages1, StageCur As Integer
            nStages1 = MOD_3D_Project.Project3D.DesignSections(nSectionCur).Nstages
            StageCur = MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage

            If FirstLoad = False Then
                inew = MyL.Count - 1
                inew += 1
            End If
            If FirstLoad Then inew = 0
            MyL.Add(New LineLoads.LineLoad)
            ' Whatever FirstLoad is, the index used from here on is that of the load just
            ' appended, and the load is named by that index as text.
            inew = MyL.Count - 1
            MyL(inew).name = CStr(inew)
            MyL(inew).XPosition = MyX1

            MyL(inew).IsSurface = True
            MyL(inew).IsElastic = True
            MyL(inew).IsOnWall = False
            MyL(inew).KeepBehindWall = False

            ' IsActive is created afresh while the other arrays keep any earlier values, but every
            ' entry up to nStages1 is overwritten in the loop.
            ReDim MyL(inew).IsActive(nStages1)
            ReDim Preserve MyL(inew).ZPositions(nStages1)
            ReDim Preserve MyL(inew).PxLoads(nStages1)
            ReDim Preserve MyL(inew).PzLoads(nStages1)
            For idot = 0 To nStages1
                MyL(inew).PxLoads(idot) = MyQx
                MyL(inew).PzLoads(idot) = MyQz
                MyL(inew).IsActive(idot) = False
                ' Sets ZPositions for every stage from that stage's left ground surface at
                ' XPosition.
                SummaryTableBuilder.AdjustSurfaceLineLoad(MyL(inew), MOD_3D_Project.Project3D.DesignSections(nSectionCur).Stages, MOD_3D_Project.Project3D.DesignSections(nSectionCur))
            Next idot
            If MyL(inew).IsSurface = True Then SummaryTableBuilder.AdjustSurfaceLineLoad(MyL(inew), MOD_3D_Project.Project3D.DesignSections(nSectionCur).Stages, MOD_3D_Project.Project3D.DesignSections(nSectionCur))
            ' Switches the load on for StageCur..nStages1 only; earlier stages stay inactive.
            ActivateLineLoad(MyL(inew), True, StageCur, nStages1)
        End Sub
#End Region
#Region "surcharge"

    ''' <summary>
    ''' Builds a surface surcharge from X1 to X2, places it on each stage's ground, switches it on
    ''' from the current stage onward, and appends it to MySUR last.
    ''' </summary>
    Public Sub AddNewSurfaceSurcharge(ByRef MySUR As List(Of SurchargeCalculations.Surcharge), ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
            MOD_3D_Project.DesignSections(nSectionCur).Nstages = MOD_3D_Project.DesignSections(nSectionCur).Stages.Count - 1
            Dim idot As Integer
            Dim nStages1, StageCur As Integer

            nStages1 = MOD_3D_Project.DesignSections(nSectionCur).Nstages
            StageCur = MOD_3D_Project.DesignSections(nSectionCur).CurrentStage

            Dim NS As New SurchargeCalculations.Surcharge
            Dim inew As Integer
            ' Count before the Add equals the index the surcharge will get, which becomes its
            ' name.
            inew = MySUR.Count
            NS.Name = CStr(inew)


            ' Orders the ends so X1 <= X2; for example X1=12, X2=4 is stored as X1=4, X2=12.
            If MyX1 > MyX2 Then
                Dim XX As Double
                XX = MyX2
                MyX2 = MyX1
                MyX1 = XX
            End If
            NS.X1 = MyX1
            NS.X2 = MyX2

            NS.IsSurface = True
            NS.IsElastic = True
            NS.IsOnWall = False
            NS.KeepBehindWall = False
            Dim QQ As SurchargeCalculations.SurchargeStageParameters


            For idot = 0 To nStages1
                QQ = New SurchargeCalculations.SurchargeStageParameters
                QQ.qX1 = MyQx
                QQ.qX2 = MyQx
                QQ.qZ1 = MyQz
                QQ.qZ2 = MyQz
                QQ.IsActive = False

            SummaryTableBuilder.AdjustSurfaceSurcharge(NS, MOD_3D_Project.DesignSections(nSectionCur).Stages, MOD_3D_Project.DesignSections(nSectionCur))
        Next idot
            ' Activation covers stages StageCur through the last; earlier stages keep their
            ' existing state.
            Call ActivateSurcharge(NS, True, StageCur, nStages1)

            MySUR.Add(NS)
    End Sub

    Public Sub SetDefaultSurcharges(ByRef DS As SummaryTableBuilder.DesignSection)

    End Sub


    ''' <summary>
    ''' Replaces every surcharge with a single default one whose stage data is sized for the
    ''' section's stages.
    ''' </summary>
    Public Sub RedimMySurcharges(ByRef SUR As List(Of SurchargeCalculations.Surcharge), ByRef DS As SummaryTableBuilder.DesignSection)
        SUR.Clear()
        Dim nStages1 As Integer
        nStages1 = DS.Stages.Count - 1
        SUR.Add(New SurchargeCalculations.Surcharge)
        SUR(0).CreateStages(nStages1)
    End Sub
    Public Sub Redim_SurchargeNstages(ByRef SUR As SurchargeCalculations.Surcharge, ByVal Nstages As Integer)
        SUR.RedimPreserveStages(Nstages)
    End Sub
    ''' <summary>
    ''' For each stage index up to MyST's upper bound, sets the surcharge's two end elevations from
    ''' that stage's LeftSurface.
    ''' </summary>
    Public Sub AdjustSurfaceSurcharge(ByRef MyS As SurchargeCalculations.Surcharge, ByRef MyST() As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim JS As Integer

        Dim nStages1 As Integer
        nStages1 = MyST.GetUpperBound(0)
        For JS = 0 To nStages1
            ' A field surcharge is first stretched to span the whole surface, from its first
            ' point's X to its last point's X, before the elevations are taken.
            If MyS.IsFieldSurcharge Then
                MyS.X1 = MyST(JS).LeftSurface(0).X
                MyS.X2 = MyST(JS).LeftSurface(MyST(JS).LeftSurface.GetUpperBound(0)).X
            End If
            MyS.Stages(JS).Z1 = SurfaceElevationAtX(MyST(JS).LeftSurface, MyS.X1)
            MyS.Stages(JS).Z2 = SurfaceElevationAtX(MyST(JS).LeftSurface, MyS.X2)
        Next JS

    End Sub

    Public Sub Remove_BAD_SurfaceSurcharges(ByRef MyS() As SurchargeCalculations.Surcharge, ByRef MyST() As StageListHelpers.StageSettings, ByRef MySTR() As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)

    End Sub
    ''' <summary>
    ''' Sets IsActive for stages N1..N2 inclusive; a stage that raises an exception, such as an
    ''' index past the end of Stages, is skipped and the loop goes on.
    ''' </summary>
    Public Sub ActivateSurcharge(ByRef MyS As SurchargeCalculations.Surcharge, ByVal MyVal As Boolean, ByVal N1 As Integer, ByVal N2 As Integer)
        Dim k As Integer
        For k = N1 To N2
            Try
                MyS.Stages(k).IsActive = MyVal
            Catch ex As Exception
            End Try
        Next k
    End Sub
#End Region
#Region "other"
    Public Sub SetDefaultLineLoads(ByRef DS As SummaryTableBuilder.DesignSection)

    End Sub
    ''' <summary>
    ''' Resizes the per-stage data of every load in the list to highest index nSTages1.
    ''' </summary>
    Public Sub RedimMyLineLoads(ByRef L As List(Of LineLoads.LineLoad), ByRef nSTages1 As Integer)
        For Each MyLL As LineLoads.LineLoad In L
            MyLL.RedimStages(nSTages1)
        Next
    End Sub

    ''' <summary>
    ''' Only the stage count comes from MyST; the surfaces are read from DS.Stages, so both must
    ''' cover the same stages. Non-surface loads keep their ZPositions.
    ''' </summary>
    Public Sub AdjustSurfaceLineLoad(ByRef MyL As LineLoads.LineLoad, ByVal MyST() As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim JS, nStages1 As Integer

        nStages1 = MyST.GetUpperBound(0)
        If MyL.IsSurface Then
            For JS = 0 To nStages1
                MyL.ZPositions(JS) = SurfaceElevationAtX(DS.Stages(JS).LeftSurface, MyL.XPosition)
        Next JS
        End If
    End Sub

    ''' <summary>
    ''' Same inclusive-range rule as ActivateSurcharge: indices outside IsActive are skipped without
    ''' error.
    ''' </summary>
    Public Sub ActivateLineLoad(ByRef MyL As LineLoads.LineLoad, ByVal MyVal As Boolean, ByVal N1 As Integer, ByVal N2 As Integer)
        Dim k As Integer
        For k = N1 To N2
            Try
                MyL.IsActive(k) = MyVal
            Catch ex As Exception
            End Try
        Next k
    End Sub
    ''' <summary>
    ''' Linear interpolation on a polyline whose X values rise; at least one point is needed.
    ''' Example with points (0,10) and (20,6) and MyX=5: U=(6-10)/20=-0.2, so the result is
    ''' 10-0.2*5=9.
    ''' </summary>
    Public Function SurfaceElevationAtX(ByVal MySL() As GraphDrawing2.DataPoint, ByVal MyX As Double) As Double
        ' Points left of the first X or right of the last X fall through the loop and get this
        ' first-point elevation; with the points above, MyX=25 gives 10.
        SurfaceElevationAtX = MySL(0).Y
        Dim iCrit, nt As Integer

        nt = MySL.GetUpperBound(0)
        ' The segment test below excludes each right end, so the exact last X needs this separate
        ' check.
        If MyX = MySL(nt).X Then SurfaceElevationAtX = MySL(nt).Y : Exit Function

        Dim U As Double
        For iCrit = 0 To nt - 1
            If MyX >= MySL(iCrit).X And MyX < MySL(iCrit + 1).X Then
                Try
                    U = (MySL(iCrit + 1).Y - MySL(iCrit).Y) / (MySL(iCrit + 1).X - MySL(iCrit).X)
                Catch
                    U = 0
                End Try
                SurfaceElevationAtX = MySL(iCrit).Y + U * (MyX - MySL(iCrit).X)
                Exit Function
            End If
        Next iCrit

    End Function

    ''' <summary>
    ''' Recomputes the elevations of all surface surcharges and then all surface line loads after
    ''' the stage surfaces change.
    ''' </summary>
    Public Sub AdjustSurfaceLoads(ByRef DS As SummaryTableBuilder.DesignSection)
        Dim j, iL As Integer

        ' Each group has its own Try, so a failure among the surcharges stops the remaining
        ' surcharges but not the line loads.
        Try
            For j = 0 To DS.Surcharges.Count - 1
                If DS.Surcharges(j).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceSurcharge(DS.Surcharges(j), DS.Stages, DS)
                End If
            Next j
        Catch ex As Exception
        End Try
        Try
            For iL = 0 To DS.LineLoads.Count - 1
                If DS.LineLoads(iL).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceLineLoad(DS.LineLoads(iL), DS.Stages, DS)
                End If
            Next iL
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resizes the four per-stage arrays to highest index nSTages1 and keeps the existing values.
    ''' </summary>
    Public Sub RedimLineLoad(ByRef L As LineLoads.LineLoad, ByRef nSTages1 As Integer)
        ReDim Preserve L.IsActive(nSTages1)
        ReDim Preserve L.ZPositions(nSTages1)
        ReDim Preserve L.PxLoads(nSTages1)
        ReDim Preserve L.PzLoads(nSTages1)
    End Sub

    ''' <summary>
    ''' Removes entry MyN by copying each later entry's fields down one slot and then dropping the
    ''' last slot.
    ''' </summary>
    Public Sub Erase_LineLoad(ByVal MyN As Integer, ByRef MySP() As LineLoads.LineLoad)
        Dim j, i, nL, nStages1 As Integer


        nL = MySP.GetUpperBound(0)
        ' IsActive is copied element by element up to the first entry's bound, so every entry is
        ' expected to have the same stage count.
        nStages1 = MySP(0).IsActive.GetUpperBound(0)
        ' Removing the last entry needs no shift; if it was the only one the array becomes
        ' Nothing.
        If MyN = nL Then
            If nL - 1 >= 0 Then
                ReDim Preserve MySP(nL - 1)
            Else
                MySP = Nothing
            End If

            Exit Sub
        End If

        ' Example with three loads (nL=2) and MyN=0: entries 1 and 2 move into slots 0 and 1, then
        ' the array shrinks to two. The array fields are assigned by reference, so after the shift
        ' two slots share those arrays until the last slot is dropped.
        For i = MyN To nL - 1
            MySP(i).IsOnWall = MySP(i + 1).IsOnWall
            MySP(i).IsElastic = MySP(i + 1).IsElastic
            MySP(i).IsSurface = MySP(i + 1).IsSurface
            MySP(i).KeepBehindWall = MySP(i + 1).KeepBehindWall
            MySP(i).name = MySP(i + 1).name
            MySP(i).KeepBackX = MySP(i + 1).KeepBackX
            MySP(i).WallIndex = MySP(i + 1).WallIndex
            MySP(i).ZPositions = MySP(i + 1).ZPositions
            MySP(i).XPosition = MySP(i + 1).XPosition
            MySP(i).PxLoads = MySP(i + 1).PxLoads
            MySP(i).PzLoads = MySP(i + 1).PzLoads
            MySP(i).CutOffAboveElevation = MySP(i + 1).CutOffAboveElevation
            For j = 0 To nStages1
                MySP(i).IsActive(j) = MySP(i + 1).IsActive(j)
            Next j
        Next i

        ReDim Preserve MySP(nL - 1)

    End Sub
    ''' <summary>
    ''' Removes point MyN from the stage's LeftSurface by moving later points down one and then
    ''' shrinking the array; removing the last point needs only the shrink.
    ''' </summary>
    Public Sub Erase_SurfacePoint(ByRef MyST As StageListHelpers.StageSettings, ByVal MyN As Integer, ByVal IsLeft As Boolean)
        Dim i As Integer
        Dim nL As Integer


        nL = MyST.LeftSurface.GetUpperBound(0)
        If MyN < nL Then
            For i = MyN To nL - 1
                MyST.LeftSurface(i) = MyST.LeftSurface(i + 1)
            Next i
        End If
        ReDim Preserve MyST.LeftSurface(nL - 1)


    End Sub


    ''' <summary>
    ''' Fills the support list with one default pile only in the demo version; otherwise the list is
    ''' left unchanged.
    ''' </summary>
    Public Sub SetDefaultSupports(ByRef SP As List(Of MOD_PileClass.Pile), nStages1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
        If VersionDemo Then

            SP.Clear()
            SP.Add(New MOD_PileClass.Pile)
            Dim nL As Integer = SP.Count - 1
            Dim il As Integer
            Dim dF As Double = 5.0
            Dim dL As Double = 25
            ' With UnitSystem above 1 the default free and fixed lengths are 1.5 and 8.5 instead
            ' of 5 and 25.
            If DS.ProjectInfo.UnitSystem > 1 Then
                dF = 1.5
                dL = 8.5
            End If
            For il = 0 To nL
                SP(il).MyPile.Type = 0
                SP(il).MyPile.Index = 0
                SP(il).MyPile.X = 0
                ' With nL=0 the loop runs once, so only one pile is made, at Z=90.
                SP(il).MyPile.Z = 90 - 10 * il
                SP(il).MyPile.S = 10
                SP(il).MyPile.Angle = 30
                SP(il).MyPile.IsActive = New Boolean(nStages1) {}
                SP(il).MyPile.IsPrestressed = New Boolean(nStages1) {}
                SP(il).MyPile.Prestress = New Double(nStages1) {}
                SP(il).MyPile.EI = 100000
                SP(il).MyPile.EA = 100000
                SP(il).MyPile.Lfree = dF
                SP(il).MyPile.Lfix = dL
                ' One length section is added, starting at 0 and ending at Lfree plus Lfix.
                SP(il).MyPile.Li.Add(New Lsection(3, 0) With {
                    .Li = 0,
                    .Lf = SP(il).Lfree + SP(il).Lfix,
                    .dL = If(.Lf = SP(il).Lfree + SP(il).Lfix, -1, 0),
                    .NonHelicalIndex = 0
                })
            Next il

            SP(0).MyPile.ActivateSupportForStages(True, True, 2, nStages1, nStages1)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the section's Anchors3 list with one default pile whose per-stage arrays have one
    ''' entry per stage.
    ''' </summary>
    Public Sub RedimMySupports(ByRef DS As SummaryTableBuilder.DesignSection)

        DS.Anchors3.Clear()
        Dim nStages1 As Integer
        nStages1 = DS.Stages.Count - 1
        Dim ik As Integer
        ' The loop runs once (ik=0), so Z is 92 and Lfree is 40.
        For ik = 0 To 0
            DS.Anchors3.Add(New MOD_PileClass.Pile)
            DS.Anchors3(ik).MyPile.Type = 0
            DS.Anchors3(ik).MyPile.Index = 0
            DS.Anchors3(ik).MyPile.X = 0
            DS.Anchors3(ik).MyPile.Z = 92 - 10 * ik
            DS.Anchors3(ik).MyPile.S = 10
            DS.Anchors3(ik).MyPile.Angle = 30
            ReDim DS.Anchors3(ik).MyPile.IsActive(nStages1)
            ReDim DS.Anchors3(ik).MyPile.IsPrestressed(nStages1)
            ReDim DS.Anchors3(ik).MyPile.Prestress(nStages1)
            DS.Anchors3(ik).MyPile.EI = 100000
            DS.Anchors3(ik).MyPile.EA = 100000
            DS.Anchors3(ik).MyPile.Lfree = 40 - ik * 5
            DS.Anchors3(ik).MyPile.Lfix = 30
        Next ik

    End Sub
    ''' <summary>
    ''' Resets the support array to one default support and gives each of its per-stage arrays one
    ''' entry per stage.
    ''' </summary>
    Public Sub RedimMySupports(ByRef SP() As ModMain.Support, ByRef DS As SummaryTableBuilder.DesignSection)

        ReDim SP(0)
        Dim nStages1 As Integer
        nStages1 = DS.Stages.Count - 1
        Dim ik As Integer
        For ik = 0 To 0
            SP(ik).Type = 0
            SP(ik).Index = 0
            SP(ik).WallIndex = 0
            SP(ik).X = 0
            SP(ik).Z = 92 - 10 * ik
            SP(ik).S = 10
            SP(ik).Angle = 30
            ReDim SP(ik).IsFixedatWall(nStages1)
            ReDim SP(ik).IsFixedatEnd(nStages1)
            ReDim SP(ik).IsActive(nStages1)
            ReDim SP(ik).Fx(nStages1)
            ReDim SP(ik).IsPrestressed(nStages1)
            ReDim SP(ik).Prestress(nStages1)
            ReDim SP(ik).AutoLength(nStages1)

            ReDim SP(ik).Pall(nStages1)
            ReDim SP(ik).Pult(nStages1)
            ReDim SP(ik).PallSTR(nStages1)
            ReDim SP(ik).PallGEO(nStages1)
            ReDim SP(ik).PultSTR(nStages1)
            ReDim SP(ik).PultGEO(nStages1)
            ReDim SP(ik).ResultsExist(nStages1)
            ReDim SP(ik).TreatSlabAsPlug(nStages1)
            ReDim SP(ik).ThermalE(nStages1)
            ReDim SP(ik).uBottom(nStages1)
            ReDim SP(ik).ML(nStages1)
            ReDim SP(ik).MR(nStages1)
            ReDim SP(ik).MCFactored(nStages1)
            ReDim SP(ik).MLfactored(nStages1)
            ReDim SP(ik).MRfactored(nStages1)
            ReDim SP(ik).MxULTtop(nStages1)
            ReDim SP(ik).VL(nStages1)
            ReDim SP(ik).VR(nStages1)
            ReDim SP(ik).VLfactored(nStages1)
            ReDim SP(ik).VRfactored(nStages1)
            ReDim SP(ik).VultL(nStages1)
            ReDim SP(ik).VultR(nStages1)

            SP(ik).EI = 100000
            SP(ik).EA = 100000
            SP(ik).Lfree = 40 - ik * 5
            SP(ik).Lfix = 30
        Next ik

    End Sub


    ''' <summary>
    ''' Resizes every per-stage array of one support to highest index nST. ReDim without Preserve
    ''' builds new arrays, so all per-stage values, results included, go back to their defaults;
    ''' Type and Index are also reset to 0 and the wall index is set to Windex.
    ''' </summary>
    Public Sub Redim_Support_Nstages(ByRef S As ModMain.Support, ByVal nST As Integer, Windex As Integer)
        Dim nStages1 As Integer
        Dim ik As Integer
        nStages1 = nST
        For ik = 0 To 0
        S.Type = 0
            S.Index = 0
            S.WallIndex = Windex
            ReDim S.MxALL(nStages1)
            ReDim S.MxULT(nStages1)
            ReDim S.MyALL(nStages1)
            ReDim S.MyULT(nStages1)
            ReDim S.IsFixedatWall(nStages1)
            ReDim S.IsFixedatEnd(nStages1)
            ReDim S.IsActive(nStages1)
            ReDim S.Fx(nStages1)
            ReDim S.M(nStages1)
            ReDim S.Flat(nStages1)
            ReDim S.FS_ULT(nStages1)
            ReDim S.FS_GEO(nStages1)
            ReDim S.ThermalE(nStages1)
            ReDim S.TreatSlabAsPlug(nStages1)
            ReDim S.uBottom(nStages1)

            ReDim S.IsPrestressed(nStages1)
            ReDim S.Prestress(nStages1)
            ReDim S.AutoLength(nStages1)
            ReDim S.Pall(nStages1)
            ReDim S.Pult(nStages1)
            ReDim S.PallSTR(nStages1)
            ReDim S.PallGEO(nStages1)
            ReDim S.PultSTR(nStages1)
            ReDim S.PultGEO(nStages1)
            ReDim S.ResultsExist(nStages1)
            ReDim S.wL(nStages1)
            ReDim S.ML(nStages1)
            ReDim S.MR(nStages1)
            ReDim S.MCFactored(nStages1)
            ReDim S.MLfactored(nStages1)
            ReDim S.MRfactored(nStages1)
            ReDim S.MxULTtop(nStages1)
            ReDim S.VL(nStages1)
            ReDim S.VR(nStages1)
            ReDim S.VLfactored(nStages1)
            ReDim S.VRfactored(nStages1)
            ReDim S.VultL(nStages1)
            ReDim S.VultR(nStages1)
            ReDim S.CapSTRcalc(nStages1)
            ReDim S.CapGEOcalc(nStages1)
        Next
    End Sub

   
    ''' <summary>
    ''' With ResetAll, end fixity is cleared for every stage first, using IsActive's bound, so
    ''' IsFixedatEnd must be at least that long; then stages StartStage..EndStage are set to State.
    ''' </summary>
    Public Sub SetSupportEndFix(ByRef MySP As ModMain.Support, ByVal State As Boolean, ByVal ResetAll As Boolean, ByVal StartStage As Integer, ByVal EndStage As Integer, ByVal Nst As Integer)
        Dim i As Integer
        If ResetAll Then
            For i = 0 To MySP.IsActive.GetUpperBound(0)
                MySP.IsFixedatEnd(i) = False
            Next i
        End If
        For i = StartStage To EndStage
            MySP.IsFixedatEnd(i) = State
        Next i
    End Sub
 
  
    ''' <summary>
    ''' Draws the excavation polyline as dashed segments and puts a mark at each point when
    ''' MyG.DrawCurve is set; any exception ends drawing silently.
    ''' </summary>
    Public Sub DrawExcavate(ByRef g As Graphics, ByRef MyXP() As Double, ByRef MyYP() As Double, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyPenColor As Color)
        Dim j, nn As Integer
        Dim myLINESsolid As New Pen(MyPenColor)
        myLINESsolid.Width = 1
        myLINESsolid.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Dim txtfont As New Font("Arial", 8, FontStyle.Regular)

        Dim txtBrush As New SolidBrush(Color.Black)
        Dim FillBrushb As New SolidBrush(Color.Black)

        Dim ix1, iy1, ix2, iy2 As Integer
        Dim MySX, MySY As Double
        MySX = MyG.XScale
        MySY = MyG.YScale
        Try

        nn = MyXP.GetUpperBound(0)
            If MyG.DrawCurve Then
                ' At least two points are needed for a segment, but a single point still gets its
                ' mark below.
                If nn >= 1 Then
                    ' World to pixel: ix = Xo+(x-Xmin)*XScale and iy = Yo+(Ymax-y)*YScale, so
                    ' higher elevations draw higher. Example with Xo=50, Xmin=0, XScale=10 and
                    ' x=3: ix=80; with Yo=20, Ymax=100, YScale=10 and y=95: iy=70. Results are
                    ' rounded to Integer.
                    iy1 = Yo + (MyG.Ymax - MyYP(0)) * MySY
                    ix1 = Xo + (MyXP(0) - MyG.Xmin) * MySX

                    For j = 1 To nn
                        iy2 = Yo + (MyG.Ymax - MyYP(j)) * MySY
                        ix2 = Xo + (MyXP(j) - MyG.Xmin) * MySX
                        g.DrawLine(myLINESsolid, ix1, iy1, ix2, iy2)
                        ix1 = ix2
                        iy1 = iy2
                    Next j
                End If

                If nn >= 0 Then


                    For j = 0 To nn


                        iy1 = Yo + (MyG.Ymax - MyYP(j)) * MySY
                        ix1 = Xo + (MyXP(j) - MyG.Xmin) * MySX
                        ' Every mark is drawn in the style of the first soil layer.
                        DrawMark(g, ix1, iy1, DS.SoilLayers(0))

                    Next j
                End If

            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' True only if the section and stage MyN are both calculated and at least one checked display
    ''' flag is on: DR_Results indices 0-4, 6-10, 23-25, 28, 29 or 39, or one of the three ratio
    ''' flags. Any exception, such as an index beyond DR_Results, makes the result False.
    ''' </summary>
    Public Function ResultsAreShown(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef DR_Results As Boolean()) As Boolean
        ResultsAreShown = False

        Try

            If DS.IsCalculated = False Then Exit Function
            If DS.Stages(MyN).IsCalculated = False Then Exit Function
            If DR_Results(8) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(10) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(0) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(1) = True Then
                ResultsAreShown = True
                Exit Function
            End If


            If DR_Results(2) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(3) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(4) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(6) = True Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(7) = True Then
                ResultsAreShown = True
                Exit Function
            End If


            If DR_Results(9) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(23) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(24) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(25) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(28) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(29) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If DR_Results(39) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If Show_Ratio_Combined = True Or Show_Ratio_Moment = True Or Show_Ratio_Shear = True Then
                ResultsAreShown = True
                Exit Function
            End If

        Catch ex As Exception
        End Try

    End Function
#End Region
End Module
