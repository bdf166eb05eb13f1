' Builds report text and a summary table from design sections, reshapes a stage's left
' ground-surface polyline for excavation and backfill, and draws and serializes a section's
' surface lines. PerformExcavation and PerformBackfill share the same three-pass scheme. First,
' nodes are inserted where cut segments cross the surface. Then duplicate nodes are removed,
' restarting after each removal. Finally, cut vertices are inserted and surface nodes are clamped
' to the cut line, downward for excavation and upward for backfill. The drawing routines hand
' their work to SurfaceLine objects and swallow any exception, so a failure only leaves the plot
' incomplete.
Imports System.Drawing
Partial Module MOD_DesignSection
    ''' <summary>
    ''' Returns a two-line text: the analysis type, a CrLf, then the drive and resist methods, each
    ''' followed by DIVS, plus optional seismic coefficients.
    ''' </summary>
    Public Function GET_ClassicalAssumptions(ByRef ST As StageListHelpers.StageSettings, ByRef DIVS As String) As String
        Dim SoilCode_Index As Integer = ST.SoilCode_Index
        Dim SoilCode_Case As Integer = ST.SoilCode_Case
        Dim DriveS As String
        Dim ResistS As String
        GET_ClassicalAssumptions = "Classical: "
        ' UndrainedAnalysis values other than 0, 1 or 2 add no tag, leaving just "Classical: "
        ' before the line break.
        Select Case ST.UndrainedAnalysis
            Case 0 : GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Drained "
            Case 1 : GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Undrained "
            Case 2 : GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Undr par. "
        End Select
        GET_ClassicalAssumptions = GET_ClassicalAssumptions & ControlChars.CrLf
        ' Each drive flag below overwrites DriveS, so when several are set the last one tested
        ' wins, and Drive_Custom beats all others.
        If ST.Drive_Ka = True Then DriveS = "Ka"
        If ST.Drive_KaTrapezoid Then
            DriveS = "Ka-Trap"
            DriveS &= "Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
            DriveS &= "Htr(%)= " & Math.Round(ST.Drive_Ka_Htri, 0) & "/" & Math.Round(ST.Drive_Ka_HtriBot, 0)
        End If
        If ST.Drive_FHWA = True Then
            DriveS = "FHWA"
            DriveS &= ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
            DriveS &= ", m= " & Math.Round(ST.mClay, 3)
        End If
        If ST.Drive_Ko = True Then DriveS = "Ko"
        If ST.Drive_Peck Then
            DriveS = "Peck 1969"
            DriveS &= ", m= " & Math.Round(ST.mClay, 3)
        End If
        If ST.Drive_TwoStep_Rect Then
            DriveS = "2 Step Rect"
            DriveS &= ", RM1= " & Math.Round(ST.Drive_TwoStep_RM1, 3) & "x H"
            DriveS &= ", RM2= " & Math.Round(ST.Drive_TwoStep_RM2, 3) & "x H"
        End If
        If ST.Drive_Custom Then DriveS = "User Def."

        ' If no drive flag is set, DriveS is still Nothing, and VB's & treats it as an empty
        ' string, so only the suffix remains.
        If ST.UseWallFRA Then DriveS &= ", + d"

        'allow for wall friction
        DriveS = "Drive: " & DriveS
        DriveS &= DIVS

        ' The resist flags follow the same last-wins order: Resist_KpMult overrides Resist_Kp,
        ' which overrides Resist_Ko_Custom, which overrides Resist_Ko.
        If ST.Resist_Ko Then ResistS = "Ko"

        If ST.Resist_Ko_Custom Then ResistS = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)

        If ST.Resist_Kp Then ResistS = "Kp"



        If ST.Resist_KpMult Then ResistS = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)
        ' The wall-friction method is chosen in order: Caquot first, then Lancellotta, and Coulomb
        ' when neither flag is set.
        If ST.UseWallFRP Then
            ResistS &= ",+ d"
            If ST.Resist_UseCaquot Then
                ResistS &= " Caquot"
            ElseIf ST.Resist_UseLancellotta Then
                ResistS &= " Lancellotta"
            Else
                ResistS &= " Coulomb"
            End If
        End If

        GET_ClassicalAssumptions &= DriveS & " Resist: " & ResistS & DIVS

        ' Coefficients are rounded to 2 decimals, so EQ_ax = 0.1534 prints as "Ax= 0.15g".
        If ST.EQ_Use Then
            GET_ClassicalAssumptions &= " EQ: Ax= " & Math.Round(ST.EQ_ax, 2) & "g, Az= " & Math.Round(ST.EQ_az, 2) & "g "
        End If
    End Function

    ''' <summary>
    ''' Fills s so that row r holds quantity r, column 0 holds the row labels and column i+1 holds
    ''' design section i; s is reallocated here, so any earlier content is lost.
    ''' </summary>
    Public Sub GenerateSummaryTableAllDS(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef s(,) As String, OptionPassPileCap As Boolean)

        Dim i As Integer
        Dim istring As String
        Dim ii As Integer

        Dim MyPile As MOD_PileClass.Pile
        Dim MatStr As String
        Dim Myx As Integer

        Myx = DS.GetUpperBound(0)
        ' With 3 sections the upper bound is 2, so s becomes (17, 3): 18 rows by 4 columns.
        ReDim s(17, Myx + 1)
        s(0, 0) = "Design section"
        s(1, 0) = "Calculation"
        s(2, 0) = "Pile type"
        ' Force, length and diameter units in the labels come from the project's general info, so
        ' the headers follow the project's unit settings.
        s(3, 0) = "Fmax compression (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(4, 0) = "Cap. compression (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(5, 0) = "Fmax tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(6, 0) = "Cap. tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(7, 0) = "Max. stress check"
        s(8, 0) = "Pile length (" & MOD_3D_Project.GeneralInfo().UnitL & ")"
        s(9, 0) = "Pile OD (" & MOD_3D_Project.GeneralInfo().UnitD & ")"
        s(10, 0) = "Bearing"
        s(11, 0) = "Pult cap. at y (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(12, 0) = "y at Pult (" & MOD_3D_Project.GeneralInfo().UnitD & ")"
        s(13, 0) = "All. cap at y (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(14, 0) = "y at Pall (" & MOD_3D_Project.GeneralInfo().UnitD & ")"
        s(15, 0) = "Lat. Dx (" & MOD_3D_Project.GeneralInfo().UnitD & ")"
        s(16, 0) = "Lat. Fx (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
        s(17, 0) = "Lat. M (" & MOD_3D_Project.GeneralInfo().UnitM & ")"


        Dim MystateS As String
        Dim jc As Integer
        For i = 0 To DS.GetUpperBound(0)
            ii = i + 1 'j + 1 --> starts from 1 since the first row is heading
            MystateS = "N/A"
            ' Only StageCount 0 to 3 map to a status; any other value stays "N/A", and LangNumber
            ' 1 picks the Italian text while any other value picks English.
            Select Case DS(i).StageCount
                Case 0 : If LangNumber = 1 Then MystateS = "Non analizzato" Else MystateS = "Not analyzed"
                Case 1 : If LangNumber = 1 Then MystateS = "Risolto con successo" Else MystateS = "Calculation successful"
                Case 2 : If LangNumber = 1 Then MystateS = "Risolto. Alcune verifiche non soddisfatte" Else MystateS = "Calculation successful, however items may be unsafe"
                Case 3 : If LangNumber = 1 Then MystateS = "Convergenza non raggiunta o collasso della paratia" Else MystateS = "Model collapses, analysis did not converge"
            End Select
            s(0, ii) = DS(i).Name
            s(1, ii) = MystateS
            MatStr = "General pile"
            ' In mode 0 the section's first anchor represents it; otherwise the pile selected by
            ' ActiveStage (footing) and ActiveStage2 (pile) is used, or, with no selection, the
            ' first pile of the first footing if one exists.
            If DS(i).DeepFNDanalysisMode = 0 Then
                MyPile = DS(i).Anchors3(0)
            Else
                If (DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0) Then
                    MyPile = DS(i).Footings(DS(i).ActiveStage).Piles(DS(i).ActiveStage2).Element
                Else
                    If DS(i).Footings.Count > 0 AndAlso DS(i).Footings(0).Piles.Count > 0 Then MyPile = DS(i).Footings(0).Piles(0).Element
                End If

            End If

            ' The helical test always looks at Anchors3(0), even in footing mode; an install
            ' method code not listed keeps the "General pile" label.
            If DS(i).Anchors3(0).IsHelical Then
                MatStr = "Helical"
            Else
                Select Case MyPile.MyPile.PileInstallMethod
                    Case -1 : MatStr = "Helical"
                    Case 3 : MatStr = "Caisson"
                    Case 5 : MatStr = "CFA"
                    Case 1 : MatStr = "Drilled"
                    Case 2 : MatStr = "Driven"
                    Case 4 : MatStr = "Micropile"
                    Case 6 : MatStr = "Drill in Displace."
                End Select
            End If
            ' In footing mode with a selected pile, the label gets a "Pile cap" prefix and the
            ' pile's name in front of the install type.
            If DS(i).DeepFNDanalysisMode > 0 Then
                'pile cap
                If (DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0) Then MatStr = "Pile cap, pile:" & MyPile.MyPile.Name & "," & MatStr
            End If

            s(2, ii) = MatStr
            ' Uncalculated sections get "N/A" in rows 3 to 17.
            If DS(i).IsCalculated Then
                ' Rows 3 to 6 are rounded to 1 decimal and row 7 to 3 decimals.
                s(3, ii) = Math.Round(DS(i).BaseLevel, 1)
                s(4, ii) = Math.Round(DS(i).CriticalPullGeo, 1)
                s(5, ii) = Math.Round(DS(i).CriticalOverhang, 1)
                s(6, ii) = Math.Round(DS(i).CriticalUplift, 1)
                s(7, ii) = Math.Round(DS(i).MaxDemand, 3)
                ' With OptionPassPileCap in footing mode and a selected pile, rows 3 to 6 are
                ' replaced by the active footing's axial results.
                If OptionPassPileCap = True And DS(i).DeepFNDanalysisMode > 0 Then
                    If (DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0) Then
                        s(3, ii) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Axial.MaxCapacity, 1)
                        s(4, ii) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Axial.MaxSlabStress, 1)
                        s(5, ii) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Axial.MinCapacity, 1)
                        s(6, ii) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Axial.MinSlabStress, 1)
                    End If
                End If
                ' Length is Lfix plus Lfree, so 10.25 and 1.5 give 11.75.
                s(8, ii) = Math.Round(MyPile.Lfix + MyPile.Lfree, 3)
                If MyPile Is Nothing = False Then
                    ' Helical piles take their diameter and bearing summary from the global
                    ' HelicalAnchors entry at the pile's index; other piles show their maximum
                    ' diameter and tip area, with UnitL followed by "2".
                    If DS(i).Anchors3(0).IsHelical Then
                        s(9, ii) = Math.Round(ModMain.HelicalAnchors(MyPile.MyPile.Index).Dp, DS(i).ProjectInfo.RoundDX)
                        s(10, ii) = ModMain.HelicalAnchors(MyPile.MyPile.Index).Return_HelixStringSummary()
                    Else
                        s(9, ii) = Math.Round(MyPile.MyRes.GetNHpileDmax(), DS(i).ProjectInfo.RoundDX)
                        s(10, ii) = "Atip= " & Math.Round(MyPile.MyPile.MyTipPlate.Ah, DS(i).ProjectInfo.RoundA) & " " & DS(i).ProjectInfo.UnitL & "2"
                    End If
                Else
                    s(9, ii) = " "
                    s(10, ii) = " "
                End If
                ' A negative DisplacementX marks rows 11 to 14 as undefined.
                If DS(i).DisplacementX < 0 Then
                    s(11, ii) = "N/A" 'not defined
                    s(12, ii) = "N/A" 'not defined
                    s(13, ii) = "N/A" 'not defined
                    s(14, ii) = "N/A" 'not defined
                Else
                    ' These rows round with Project3D's digit settings, whereas rows 9 and 10 use
                    ' the section's own ProjectInfo.
                    s(11, ii) = Math.Round(DS(i).DisplacementX, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    s(12, ii) = Math.Round(DS(i).CutLevel, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    s(13, ii) = Math.Round(DS(i).MinDepth, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    s(14, ii) = Math.Round(DS(i).GlobalScale, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                End If
                ' Lateral results come from LateralCritical in single-pile mode and from
                ' LateralCritical_COMB in footing mode.
                If DS(i).DeepFNDanalysisMode = 0 Then
                    s(15, ii) = Math.Round(MyPile.MyRes.LateralCritical.DX, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    s(16, ii) = Math.Round(MyPile.MyRes.LateralCritical.Fx, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    s(17, ii) = Math.Round(MyPile.MyRes.LateralCritical.M, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                Else
                    s(15, ii) = Math.Round(MyPile.MyRes.LateralCritical_COMB.DX, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    s(16, ii) = Math.Round(MyPile.MyRes.LateralCritical_COMB.Fx, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    s(17, ii) = Math.Round(MyPile.MyRes.LateralCritical_COMB.M, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Else
                MatStr = "N/A"
                s(3, ii) = MatStr
                s(4, ii) = MatStr
                s(5, ii) = MatStr
                s(6, ii) = MatStr
                s(7, ii) = MatStr
                s(8, ii) = MatStr
                s(9, ii) = MatStr
                s(10, ii) = MatStr
                s(11, ii) = MatStr
                s(12, ii) = MatStr
                s(13, ii) = MatStr
                s(14, ii) = MatStr
                s(15, ii) = MatStr
                s(16, ii) = MatStr
                s(17, ii) = MatStr
            End If

        Next

    End Sub

    ''' <summary>
    ''' Lowers MyST.LeftSurface to the cut polyline (Xcut, Ycut) wherever the cut lies below it; the
    ''' surface stays ordered by position, and nodes are inserted in place.
    ''' </summary>
    Public Sub PerformExcavation(ByVal MyN As Integer, ByRef MyST As StageListHelpers.StageSettings, ByRef Xcut() As Double, ByVal Ycut() As Double)
        Dim Nold As Integer
        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim Ncut As Integer
        Dim MyYNew() As Double
        ' Ncut is an upper bound, so the cut has Ncut+1 vertices and Ncut segments.
        Ncut = Xcut.GetUpperBound(0)
        ReDim MyYNew(Ncut)
        Dim Junk1 As Integer
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim X3 As Double
        Dim Y3 As Double
        Dim X4 As Double
        Dim Y4 As Double
        Dim X5 As Double
        Dim Y5 As Double
        Dim Yc1 As Double
        For i = 0 To Ncut - 1
            X3 = Xcut(i)
            Y3 = Ycut(i)
            X4 = Xcut(i + 1)
            Y4 = Ycut(i + 1)

            ' Orders each cut segment so that X3 <= X4, which the range tests in the last pass
            ' rely on.
            If X3 > X4 Then
                X4 = X3
                Y4 = Y3
                X3 = Xcut(i + 1)
                Y3 = Ycut(i + 1)
            End If

            ' Nold is re-read for each cut segment because earlier insertions grow the surface
            ' array.
            Nold = MyST.LeftSurface.GetUpperBound(0)
            ' Vertical cut segments (X3 = X4) are skipped here; their endpoints are still handled
            ' by the vertex pass.
            If X3 <> X4 Then
                For ii = 0 To Nold - 1
                    X1 = MyST.LeftSurface(ii).X
                    Y1 = MyST.LeftSurface(ii).Y
                    X2 = MyST.LeftSurface(ii + 1).X
                    Y2 = MyST.LeftSurface(ii + 1).Y

                    ' X5 and Y5 are used afterward as the crossing point of surface segment ii and
                    ' the cut segment.
                    If LineSegmentsIntesect(X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5) = True Then
                        ' Crossings at a cut endpoint, compared to 3 decimals, are not inserted
                        ' here; the vertex pass handles those points.
                        If Math.Round(X5, 3) <> Math.Round(X3, 3) Then
                            If Math.Round(X5, 3) <> Math.Round(X4, 3) Then
                                ' Inserts at ii+1 by growing the array and shifting the tail
                                ' right. For example, with points 0 to 3 and a crossing on segment
                                ' 1-2, the old points 2 and 3 move to 3 and 4, and the new point
                                ' becomes 2. The For bound was fixed at loop start, so segments
                                ' appended at the end are not revisited in this pass.
                                Nold = Nold + 1
                                ReDim Preserve MyST.LeftSurface(Nold)
                                For iii = Nold To ii + 1 Step -1
                                    MyST.LeftSurface(iii).X = MyST.LeftSurface(iii - 1).X
                                    MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii - 1).Y
                                Next
                                MyST.LeftSurface(ii + 1).X = X5
                                MyST.LeftSurface(ii + 1).Y = Y5
                            End If
                        End If
                    End If

                Next
            End If
        Next
' Entry point for duplicate removal: after each deletion control jumps back here, because indices
' have shifted, and it falls through only when no two nodes match.
L1:

        '****************************************************************************
        'check if step occurs in the soil plot, start from ii=63.2 and jj=90.08 for test
        'find the highest stratum
        'we assume that the highest wall height is defined at a point equal to one of the X point defined in MyST.SurfaceL
        '************************************************************************
        Dim Nsize As Integer
        Nsize = MyST.LeftSurface.GetUpperBound(0)
        For i = 0 To Nsize
            For ii = 1 To Nsize
                If ii <> i Then
                    ' Nodes count as duplicates when both X and Y match after rounding to 3
                    ' decimals; the later-indexed copy ii is removed.
                    If Math.Round(MyST.LeftSurface(i).X, 3) = Math.Round(MyST.LeftSurface(ii).X, 3) And Math.Round(MyST.LeftSurface(i).Y, 3) = Math.Round(MyST.LeftSurface(ii).Y, 3) Then
                        ' When the duplicate is the last node no shift is needed; the array is
                        ' simply truncated by one.
                        If ii < Nsize Then ' ---> then check if there is only one strata
                            For iii = ii To Nsize - 1
                                MyST.LeftSurface(iii).X = MyST.LeftSurface(iii + 1).X
                                MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii + 1).Y
                            Next
                        End If
                        ReDim Preserve MyST.LeftSurface(Nsize - 1)
                        GoTo L1
                    End If
                End If
            Next
        Next i
        GoTo ContSTEPS

ContSTEPS:

        'now see if a nodes lies between two x coordinates
        For i = 0 To Ncut
            ' Each cut vertex lying strictly inside a surface segment's X range is inserted when
            ' the surface there (Yc1) is above it. For example, on a segment from (0,10) to
            ' (10,10) with vertex (5,6), Yc1 = 10 > 6, so (5,6) is inserted. The next segment then
            ' starts at X3, so the vertex is not inserted twice.
            X3 = Xcut(i)
            Y3 = Ycut(i)

            Nold = MyST.LeftSurface.GetUpperBound(0)
            For ii = 0 To Nold - 1
                X1 = MyST.LeftSurface(ii).X
                Y1 = MyST.LeftSurface(ii).Y
                X2 = MyST.LeftSurface(ii + 1).X
                Y2 = MyST.LeftSurface(ii + 1).Y
                If X3 > X1 And X3 < X2 Then
                    Yc1 = Find_VALinBetweenX(X3, X1, Y1, X2, Y2)


                    'add the node
                    If Yc1 > Y3 Then
                        Nold = Nold + 1
                        ReDim Preserve MyST.LeftSurface(Nold)
                        For iii = Nold To ii + 1 Step -1
                            MyST.LeftSurface(iii).X = MyST.LeftSurface(iii - 1).X
                            MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii - 1).Y
                        Next iii
                        MyST.LeftSurface(ii + 1).X = X3
                        MyST.LeftSurface(ii + 1).Y = Y3
                    End If

                End If
            Next ii
        Next i

        ' Clamps every surface node whose X lies within a cut segment, ends included, down to the
        ' cut line's value there. For example, node (5,10) under a cut from (0,6) to (10,8)
        ' becomes (5,7) if Find_VALinBetweenX returns 7. Nodes already below the cut are left
        ' alone, so the result is the lower of surface and cut.
        For i = 0 To Ncut - 1
            X3 = Xcut(i)
            Y3 = Ycut(i)
            X4 = Xcut(i + 1)
            Y4 = Ycut(i + 1)
            If X3 > X4 Then
                X4 = X3
                Y4 = Y3
                X3 = Xcut(i + 1)
                Y3 = Ycut(i + 1)
            End If

            If X3 <> X4 Then
                Nold = MyST.LeftSurface.GetUpperBound(0)
                For ii = 0 To Nold
                    X1 = MyST.LeftSurface(ii).X
                    Y1 = MyST.LeftSurface(ii).Y
                    If X3 <= X1 And X1 <= X4 Then
                        Yc1 = Find_VALinBetweenX(X1, X3, Y3, X4, Y4)
                        If Y1 > Yc1 Then MyST.LeftSurface(ii).Y = Yc1
                    End If
                Next ii
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Mirror of PerformExcavation that raises MyST.LeftSurface up to the fill polyline (Xcut,
    ''' Ycut) wherever the fill lies above it, using the same insert, deduplicate, insert-vertex and
    ''' clamp passes.
    ''' </summary>
    Public Sub PerformBackfill(ByVal MyN As Integer, ByRef MyST As StageListHelpers.StageSettings, ByRef Xcut() As Double, ByVal Ycut() As Double)
        Dim Nold As Integer
        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim Ncut As Integer
        Dim MyYNew() As Double
        Ncut = Xcut.GetUpperBound(0)
        ReDim MyYNew(Ncut)
        Dim Junk1 As Integer
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim X3 As Double
        Dim Y3 As Double
        Dim X4 As Double
        Dim Y4 As Double
        Dim X5 As Double
        Dim Y5 As Double
        Dim Yc1 As Double

        '****************************************************************************
        'first test existing soil segments against backfill layer
        'find the highest stratum
        'we assume that the highest wall height is defined at a point equal to one of the X point defined in MyST.SurfaceL
        '************************************************************************
        For i = 0 To Ncut - 1
            X3 = Xcut(i)
            Y3 = Ycut(i)
            X4 = Xcut(i + 1)
            Y4 = Ycut(i + 1)
            If X3 > X4 Then
                X4 = X3
                Y4 = Y3
                X3 = Xcut(i + 1)
                Y3 = Ycut(i + 1)
            End If

            ' Nold is re-read for each fill segment because insertions from earlier segments grow
            ' the array.
            Nold = MyST.LeftSurface.GetUpperBound(0)
            If X3 <> X4 Then
                For ii = 0 To Nold - 1
                    X1 = MyST.LeftSurface(ii).X
                    Y1 = MyST.LeftSurface(ii).Y
                    X2 = MyST.LeftSurface(ii + 1).X
                    Y2 = MyST.LeftSurface(ii + 1).Y

                    ' As in the excavation pass, a crossing is inserted only when it lies away
                    ' from both fill endpoints (to 3 decimals), and the fill vertex pass places
                    ' those endpoints.
                    If LineSegmentsIntesect(X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5) = True Then
                        If Math.Round(X5, 3) <> Math.Round(X3, 3) Then
                            If Math.Round(X5, 3) <> Math.Round(X4, 3) Then
                                Nold = Nold + 1
                                ReDim Preserve MyST.LeftSurface(Nold)
                                For iii = Nold To ii + 1 Step -1
                                    MyST.LeftSurface(iii).X = MyST.LeftSurface(iii - 1).X
                                    MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii - 1).Y
                                Next
                                MyST.LeftSurface(ii + 1).X = X5
                                MyST.LeftSurface(ii + 1).Y = Y5
                            End If
                        End If
                    End If


                Next
            End If
        Next
' Restart point for duplicate removal; unlike the excavation version, Nold here is re-read for
' each i from the current array size.
L1:

        '****************************************************************************
        'check if step occurs in the soil plot, start from ii=63.2 and jj=90.08 for test
        'find the highest stratum
        'we assume that the highest wall height is defined at a point equal to one of the X point defined in MyST.SurfaceL
        '************************************************************************
        Dim Nsize As Integer
        Nsize = MyST.LeftSurface.GetUpperBound(0)
        For i = 0 To Nsize
            Nold = MyST.LeftSurface.GetUpperBound(0)
            For ii = 1 To Nold
                If ii <> i Then
                    ' A later copy ii that matches node i to 3 decimals in both coordinates is
                    ' removed by shifting the tail left and shrinking by one.
                    If Math.Round(MyST.LeftSurface(i).X, 3) = Math.Round(MyST.LeftSurface(ii).X, 3) And Math.Round(MyST.LeftSurface(i).Y, 3) = Math.Round(MyST.LeftSurface(ii).Y, 3) Then
                        If ii < Nold Then ' ---> then check if there is only one strata
                            For iii = ii To Nold - 1
                                MyST.LeftSurface(iii).X = MyST.LeftSurface(iii + 1).X
                                MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii + 1).Y
                            Next
                        End If
                        ReDim Preserve MyST.LeftSurface(Nold - 1)
                        GoTo L1
                    End If
                End If
            Next
        Next i
        GoTo ContSTEPS

ContSTEPS:

        'now see if a nodes lies between two x coordinates
        For i = 0 To Ncut
            ' A fill vertex is inserted only where the surface under it is lower (Yc1 < Y3), which
            ' is the reverse of the excavation test.
            X3 = Xcut(i)
            Y3 = Ycut(i)

            Nold = MyST.LeftSurface.GetUpperBound(0)
            For ii = 0 To Nold - 1
                X1 = MyST.LeftSurface(ii).X
                Y1 = MyST.LeftSurface(ii).Y
                X2 = MyST.LeftSurface(ii + 1).X
                Y2 = MyST.LeftSurface(ii + 1).Y
                If X3 > X1 And X3 < X2 Then
                    Yc1 = Find_VALinBetweenX(X3, X1, Y1, X2, Y2)


                    'add the node
                    If Yc1 < Y3 Then
                        Nold = Nold + 1
                        ReDim Preserve MyST.LeftSurface(Nold)
                        For iii = Nold To ii + 1 Step -1
                            MyST.LeftSurface(iii).X = MyST.LeftSurface(iii - 1).X
                            MyST.LeftSurface(iii).Y = MyST.LeftSurface(iii - 1).Y
                        Next iii
                        MyST.LeftSurface(ii + 1).X = X3
                        MyST.LeftSurface(ii + 1).Y = Y3
                        'skip the new node in case two cuts occur in the same segment
                        ii = ii + 1
                    End If

                End If
            Next ii
        Next i

        ' Raises every surface node within a fill segment's X span, ends included, up to the fill
        ' line, so the result is the higher of surface and fill. For example, node (5,4) under a
        ' fill from (0,6) to (10,8) becomes (5,7) if Find_VALinBetweenX returns 7.
        For i = 0 To Ncut - 1
            X3 = Xcut(i)
            Y3 = Ycut(i)
            X4 = Xcut(i + 1)
            Y4 = Ycut(i + 1)
            If X3 > X4 Then
                X4 = X3
                Y4 = Y3
                X3 = Xcut(i + 1)
                Y3 = Ycut(i + 1)
            End If

            If X3 <> X4 Then
                Nold = MyST.LeftSurface.GetUpperBound(0)
                For ii = 0 To Nold
                    X1 = MyST.LeftSurface(ii).X
                    Y1 = MyST.LeftSurface(ii).Y
                    If X3 <= X1 And X1 <= X4 Then
                        Yc1 = Find_VALinBetweenX(X1, X3, Y3, X4, Y4)
                        If Y1 < Yc1 Then MyST.LeftSurface(ii).Y = Yc1
                    End If
                Next ii
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Any error is ignored because of On Error Resume Next. The SurfaceLine object is not kept, so
    ''' the call matters only for what GenerateFromDSAndBorings changes in the objects passed to it:
    ''' the section's boring, the section and the project sleeves.
    ''' </summary>
    Public Sub GenerateSurfaceLines(ByRef DS As SummaryTableBuilder.DesignSection, ByRef Angle As Double)
        On Error Resume Next
        Dim MySLU As New SurfaceLine
        MySLU.GenerateFromDSAndBorings(MOD_3D_Project.Project3D.Borings(DS.BoringIndex), DS, 0, Angle, True, MOD_3D_Project.Project3D.Sleeves)

    End Sub

    ''' <summary>
    ''' Sets the first tie's caption and label flags from ModMain.Show_XY, then draws each surface
    ''' line in order against the section geometry. An exception, including one from a missing
    ''' SurfaceLines or Ties(0), ends drawing silently at that point.
    ''' </summary>
    Public Sub DrawCustomLayerLines(ByRef g As Graphics, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFont As Font)

        Try

            Dim Ncut As Integer
            Dim i As Integer

            Ncut = DS.SurfaceLines.Count - 1

            DS.Ties(0).ShowCaption = ModMain.Show_XY
            DS.Ties(0).ShowDataLabels = ModMain.Show_XY
            For i = 0 To Ncut
                DS.SurfaceLines(i).Draw(g, Xo, Yo, DS.Geometry, DS.Ties(0), MyG, MyFont)
            Next
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Draws the soil regions by handing the section, the sleeves and the transition-level options
    ''' to a new SurfaceLine; any exception is swallowed, so a failure only leaves the regions
    ''' undrawn.
    ''' </summary>
    Public Sub DrawCustomSoilLayers(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Xo As Double, ByRef Zo As Double, ByRef ShowTranLevelB As Boolean, ByRef TranLevel As Integer)
        Dim MySLU As New SurfaceLine
        Try

            With MySLU
                .DrawRegionsFromLayers(g, MyN, MyG, Xo, Zo, DS, MOD_3D_Project.Project3D.Sleeves, ShowTranLevelB, TranLevel)
            End With
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws only AlternateSurfaceLines, each with the same blue dashed pen; when the list is
    ''' Nothing nothing is drawn, and an exception stops the remaining lines silently.
    ''' </summary>
    Public Sub DrawPorePressureLines(ByRef g As Graphics, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFont As Font, ByRef MyN As Integer)

        If DS.AlternateSurfaceLines IsNot Nothing Then
            Try
                Dim Ncut As Integer
                Dim i As Integer
                Ncut = DS.AlternateSurfaceLines.Count - 1
                Dim MyPEN As New Pen(Drawing.Color.Blue)
                MyPEN.DashStyle = Drawing2D.DashStyle.Dash
                For i = 0 To Ncut
                    DS.AlternateSurfaceLines(i).Draw(g, Xo, Yo, MyG, MyPEN)
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes a header line, then a line with UseCustomLineMode, DIVS and Ncut, then each line's
    ''' own text under a "* LAYER SURFACE LINE i" marker, and finally an end marker. Ncut is an
    ''' upper index, so two lines are written as 1 and none as -1, and a reader must add one to get
    ''' the count. MyVER is passed to each line's ToString.
    ''' </summary>
    Public Function CustomSurfaceLinesToString(ByRef DS As SummaryTableBuilder.DesignSection, ByRef DIVS As String, ByRef MyVER As Double) As String
        Dim i1 As Integer
        Dim Ncut As Integer
        CustomSurfaceLinesToString = ""
        CustomSurfaceLinesToString &= "* CUSTOM SURFACE LINE DATA" & ControlChars.CrLf
        If DS.SurfaceLines Is Nothing Then
            Ncut = -1
        Else
            Ncut = DS.SurfaceLines.Count - 1
        End If

        CustomSurfaceLinesToString &= DS.UseCustomLineMode & DIVS & Ncut & ControlChars.CrLf

        If Ncut >= 0 Then
            Dim STR As String
            For i1 = 0 To Ncut
                CustomSurfaceLinesToString &= "* LAYER SURFACE LINE " & i1 & ControlChars.CrLf
                STR = DS.SurfaceLines(i1).ToString(DIVS, MyVER)
                CustomSurfaceLinesToString &= STR
            Next
        End If

        CustomSurfaceLinesToString &= "*END CUSTOM SURFACE LINE DATA" & ControlChars.CrLf
    End Function
End Module
