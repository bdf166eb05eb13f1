Partial Friend Module SummaryTableBuilder

#Region "CAD"

    ''' <summary>
    ''' ترسیم سطح دیواره‌های گمانه
    ''' </summary>
    Public Sub DrawExcavationSurface(ByRef g As System.Drawing.Graphics _
                                   , ByRef Canvas As Object _
                                   , ByVal Stage As StageListHelpers.StageSettings _
                                   , ByVal SectionPoints_HT As SurfaceLineModule.LabelSeries _
                                   , ByRef MScreen As GraphDrawing2.GraphSettings _
                                   , ByVal ExOptions As ProjectInfoHelper.ProjectInfo2 _
                                   , ByVal Margin_Left As Integer _
                                   , ByVal Margin_Bottom As Integer _
                                   , ByVal ExcMaterialColor As System.Drawing.Color _
                                   )

        'ترسیم سطح دیواره‌های گمانه

        Dim i, j, k As Integer
        ' Scratch values reused in several roles: swap temporaries in the sort, the X being
        ' inserted, interpolation slopes, and later the pixel-space slopes of the wall and ground
        ' edges in a segment.
        Dim tempS1, tempS2 As Double
        ' nsk and nst hold the upper bounds of the wall-surface points and the section points. n
        ' is the upper bound of the working arrays and grows by one for every vertex inserted.
        Dim nsk, nst, n As Integer
        Dim txt As String

        nsk = Stage.LeftSurface.GetUpperBound(0)
        nst = SectionPoints_HT.ValuesX.GetUpperBound(0)

        ' VB declares arrays by upper bound, so each array holds nsk + 1 elements. AscreenHt stays
        ' zero until the ground-level pass below fills it with the section height at each wall X.
        Dim AscreenX(nsk), AscreenY(nsk), AscreenHt(nsk) As Double

        ' Copies the left-surface points into local arrays, so the sort and the insertions below
        ' never reorder or resize Stage.LeftSurface.
        For i = 0 To nsk
            AscreenX(i) = Stage.LeftSurface(i).X
            AscreenY(i) = Stage.LeftSurface(i).Y
        Next
        n = nsk
        k = n
        For j = 0 To n
            txt = txt & AscreenX(j) & vbTab & AscreenY(j) & vbTab & AscreenHt(j) & vbCrLf
        Next
        txt = ""

        ' Exchange sort by ascending X that swaps Y together with X, so each point keeps its pair.
        ' AscreenHt is not swapped because it is still all zero. Example: X = 5, 2, 8 becomes 2,
        ' 5, 8 after the j = 0 pass.
        For j = 0 To k - 1
            For i = j + 1 To k
                If AscreenX(i) < AscreenX(j) Then
                    tempS1 = AscreenX(j)
                    tempS2 = AscreenY(j)
                    AscreenX(j) = AscreenX(i)
                    AscreenY(j) = AscreenY(i)
                    AscreenX(i) = tempS1
                    AscreenY(i) = tempS2
                End If
            Next i
        Next j

        ' Adds a wall vertex at every section-point X that falls strictly inside a wall segment.
        ' The ground profile then bends only at wall vertices, so each segment drawn later has
        ' straight wall and ground edges. An X equal to an existing vertex, or outside the wall's
        ' X range, adds nothing. Exit For inserts each section X at most once.
        For i = 0 To nst
            tempS1 = SectionPoints_HT.ValuesX(i)
            For j = 0 To n - 1
                If tempS1 > AscreenX(j) And tempS1 < AscreenX(j + 1) Then
                    n = n + 1
                    ' ReDim Preserve grows the three arrays by one slot and keeps their contents.
                    ' The loop below then shifts elements j+1 onward one place to the right, which
                    ' opens slot j+1 for the new vertex.
                    ReDim Preserve AscreenX(n), AscreenY(n), AscreenHt(n)
                    For k = n To j + 1 Step -1
                        AscreenX(k) = AscreenX(k - 1)
                        AscreenY(k) = AscreenY(k - 1)
                    Next k
                    AscreenX(j + 1) = tempS1
                    Try
                        ' After the shift, the old vertex j+1 sits at j+2, so this slope spans the
                        ' original segment. Because the comparison is strict, X(j) < tempS1 <
                        ' X(j+2), and the denominator is positive. Example: j at (0, 10), j+2 at
                        ' (4, 2), tempS1 = 1 gives slope -2 and Y = 8.
                        tempS2 = (AscreenY(j + 2) - AscreenY(j)) / (AscreenX(j + 2) - AscreenX(j))
                    Catch
                        tempS2 = BinaryResources.GetDouble(8)
                    End Try
                    AscreenY(j + 1) = AscreenY(j) + tempS2 * (tempS1 - AscreenX(j))
                    Exit For
                End If
            Next j
        Next i

        For j = 0 To n
            txt = txt & AscreenX(j) & vbTab & AscreenY(j) & vbTab & AscreenHt(j) & vbCrLf
        Next
        txt = ""

        ' Sets the ground height under each wall vertex. Left of the first section X it takes the
        ' first Z, right of the last section X it takes the last Z, and in between it interpolates
        ' linearly within the interval [X(i), X(i+1)). The clamps assume the section X values are
        ' in ascending order. Example: section X 0 and 10 with Z 100 and 90, vertex X = 4, gives
        ' 96.
        For j = 0 To n
            If AscreenX(j) <= SectionPoints_HT.ValuesX(0) Then
                AscreenHt(j) = SectionPoints_HT.ValuesZ(0)
            ElseIf AscreenX(j) >= SectionPoints_HT.ValuesX(nst) Then
                AscreenHt(j) = SectionPoints_HT.ValuesZ(nst)
            Else
                For i = 0 To nst - 1
                    If AscreenX(j) >= SectionPoints_HT.ValuesX(i) And AscreenX(j) < SectionPoints_HT.ValuesX(i + 1) Then
                        Try
                            tempS2 = (SectionPoints_HT.ValuesZ(i + 1) - SectionPoints_HT.ValuesZ(i)) / (SectionPoints_HT.ValuesX(i + 1) - SectionPoints_HT.ValuesX(i))
                        Catch
                            tempS2 = BinaryResources.GetDouble(8)
                        End Try
                        AscreenHt(j) = SectionPoints_HT.ValuesZ(i) + tempS2 * (AscreenX(j) - SectionPoints_HT.ValuesX(i))
                    End If
                Next i
            End If
        Next j

        For j = 0 To n
            txt = txt & AscreenX(j) & vbTab & AscreenY(j) & vbTab & AscreenHt(j) & vbCrLf
        Next
        txt = txt

        ' One path is reused for every segment. It is reset before each quadrilateral or triangle
        ' is built, so fills never pick up earlier outlines.
        Dim p1 As New System.Drawing.Drawing2D.GraphicsPath

        Dim ratx, raty As Double
        ' The graph's own scale is the default. It is replaced below when the grid is shown.
        ratx = MScreen.XScale
        raty = MScreen.YScale
        Dim brush1 As New System.Drawing.SolidBrush(Color.Black)

        Dim Pen1 As New System.Drawing.Pen(Color.Red)

        Pen1.Width = 1.5

        If MScreen.ShowGrid Then
            ' With the grid shown, the pixels per unit come from the canvas size less the margins
            ' and a resource offset, divided by the axis range. Canvas is a late-bound Object, so
            ' its Width and Height are resolved at run time.
            ratx = ((Canvas.Width - Margin_Left) - BinaryResources.GetInt(37)) / Math.Abs(MScreen.Xmax - MScreen.Xmin)
            raty = ((Canvas.Height - Margin_Bottom) - BinaryResources.GetInt(54)) / Math.Abs(MScreen.Ymax - MScreen.Ymin)

        End If

        Dim scalmx, scalmy As Integer
        Dim xmn, ymn As Double

        ' A reversed X axis puts the origin at Xmax with a multiplier of -1, so pixel x increases
        ' as the value decreases. DrawCurve flips the Y axis the same way, using Ymax.
        If Not MScreen.ReverseXAxis Then
            scalmx = 1
            xmn = MScreen.Xmin
        Else
            scalmx = -1
            xmn = MScreen.Xmax
        End If
        If Not MScreen.DrawCurve Then
            scalmy = 1
            ymn = MScreen.Ymin
        Else
            scalmy = -1
            ymn = MScreen.Ymax
        End If
        ' Assigning the Double expressions below to these Integers rounds them to the nearest
        ' whole pixel, with ties going to the even value.
        Dim x1, y1, x2, y2, i1, j1, x3, y3, i2, j2 As Integer
        p1.AddLine(0, 0, 1, 1)
        ' Each segment i to i+1 becomes a quadrilateral. Its top is the wall edge (x1,y1)-(x2,y2),
        ' and its bottom is the ground edge at the same pixel columns, because i1 = x2 and i2 =
        ' x1.
        For i = 0 To n - 1
            x1 = Margin_Left + (AscreenX(i) - xmn) * scalmx * ratx
            y1 = Margin_Bottom + (AscreenY(i) - ymn) * scalmy * raty

            x2 = Margin_Left + (AscreenX(i + 1) - xmn) * scalmx * ratx
            y2 = Margin_Bottom + (AscreenY(i + 1) - ymn) * scalmy * raty

            i1 = x2
            j1 = Margin_Bottom + (AscreenHt(i + 1) - ymn) * scalmy * raty

            i2 = x1
            j2 = Margin_Bottom + (AscreenHt(i) - ymn) * scalmy * raty
            p1.Reset()

            ' If the wall is at or above the ground at both ends, the band is drawn in the
            ' excavation material colour. If it is at or below the ground at both ends, the band
            ' is painted white. Equality at both ends matches the first test, so that case gets
            ' the material colour.
            If AscreenY(i) >= AscreenHt(i) And AscreenY(i + 1) >= AscreenHt(i + 1) Then
                brush1.Color = ExcMaterialColor
                p1.AddLine(x1, y1, x2, y2)
                p1.AddLine(x2, y2, i1, j1)
                p1.AddLine(i1, j1, i2, j2)
                p1.AddLine(i2, j2, x1, y1)
                g.FillPath(brush1, p1)
            ElseIf AscreenY(i) <= AscreenHt(i) And AscreenY(i + 1) <= AscreenHt(i + 1) Then

                brush1.Color = Color.White
                p1.AddLine(x1, y1, x2, y2)
                p1.AddLine(x2, y2, i1, j1)
                p1.AddLine(i1, j1, i2, j2)
                p1.AddLine(i2, j2, x1, y1)
                g.FillPath(brush1, p1)
            Else

                Try
                    ' Pixel-space slopes of the wall edge (tempS1) and the ground edge (tempS2),
                    ' used to find where the two edges cross.
                    tempS1 = (y2 - y1) / (x2 - x1)
                Catch
                    tempS1 = BinaryResources.GetDouble(8)
                End Try
                Try
                    tempS2 = (j1 - j2) / (i1 - i2)
                Catch
                    tempS2 = BinaryResources.GetDouble(8)
                End Try
                Try
                    ' Solves y1 + s1(x - x1) = j2 + s2(x - i2) for the crossing point. Example:
                    ' wall (0,0)-(10,10) with s1 = 1 and ground (0,10)-(10,0) with s2 = -1 give x3
                    ' = (0 - 10 - 0 + 0) / (-2) = 5 and y3 = 5. If this throws, the midpoint of
                    ' the wall edge is used instead.
                    x3 = ((y1 - j2) - x1 * tempS1 + i2 * tempS2) / (tempS2 - tempS1)
                    y3 = y1 + tempS1 * (x3 - x1)

                Catch
                    x3 = (x1 + x2) / 2
                    y3 = (y1 + y2) / 2
                End Try

                ' The wall is above the ground at the start and below it at the end. The triangle
                ' before the crossing gets the material colour and the triangle after it is
                ' painted white. The else-if handles the opposite order. Every mixed case matches
                ' exactly one of the two tests.
                If AscreenY(i) >= AscreenHt(i) And AscreenY(i + 1) < AscreenHt(i + 1) Then

                    brush1.Color = ExcMaterialColor
                    p1.AddLine(x1, y1, x3, y3)
                    p1.AddLine(x3, y3, i2, j2)
                    p1.AddLine(i2, j2, x1, y1)

                    g.FillPath(brush1, p1)
                    p1.Reset()

                    p1.AddLine(x3, y3, x2, y2)
                    p1.AddLine(x2, y2, i1, j1)
                    p1.AddLine(i1, j1, x3, y3)
                    brush1.Color = Color.White

                    g.FillPath(brush1, p1)
                ElseIf AscreenY(i) < AscreenHt(i) And AscreenY(i + 1) >= AscreenHt(i + 1) Then

                    brush1.Color = Color.White
                    p1.AddLine(x1, y1, x3, y3)
                    p1.AddLine(x3, y3, i2, j2)
                    p1.AddLine(i2, j2, x1, y1)
                    g.FillPath(brush1, p1)

                    brush1.Color = ExcMaterialColor
                    p1.Reset()
                    p1.AddLine(x3, y3, x2, y2)
                    p1.AddLine(x2, y2, i1, j1)
                    p1.AddLine(i1, j1, x3, y3)

                    g.FillPath(brush1, p1)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' نمایش جدول کد مشخصات خاک برای مقاطع طراحی انتخاب شده
    ''' </summary>
    Public Sub GenerateSoilCodeTableAllDesignSections(ByRef SelectedSections() As DesignSection _
                                                  , ByRef mySoilCodeTable(,) As String _
                                                  , ByRef ShowSectionNumberOnTable As Boolean _
                                                  , ByRef SoilCodeTableSoilCodeIndex() As Integer _
                                                  , ByRef SoilCodeTableCaseCodeIndex() As Integer _
                                                  , ByRef SoilCodeTableSectionIndex() As Integer _
                                                  , ByRef SoilCodeTableStageIndex() As Integer _
                                                  )

        ' nr is the upper bound of the rows built so far, and -1 means none. The table is stored
        ' as (column, row), so ReDim Preserve, which can resize only the last dimension, adds
        ' rows. Columns are section name, stage label, code name and case name. The four index
        ' arrays map each row back to its code, case, section and stage.
        Dim i, j, nr As Integer
        Dim mySoilCodeTable_SoilCodeIndex_reference As Integer
        Dim mySoilCodeTable_CaseCodeIndex_reference As Integer
        Dim mySoilCodeTable_SoilCodeIndex As Integer
        Dim mySoilCodeTable_CaseCodeIndex As Integer

        Dim Same_Stages As Boolean = True

        nr = -1

        ' Any exception, such as a section with no stages or a code or case index outside
        ' SoilCodeDefaults, ends the loop silently. The rows built before it stay in the outputs.
        ' If no row is built, the output arrays are left as they were passed in.
        Try

            For i = 0 To SelectedSections.GetUpperBound(0)
                With SelectedSections(i)

                    ' When stage 0 uses multiple codes, the section gets a single "All Stages" row
                    ' with placeholder text. Its soil index comes from a resource value and its
                    ' case index is -1.
                    If .Stages(0).UseMultipleCodes Then

                        'ایجاد ستون برای در جدول برای این مرحله اجرایی از یک مقطع طراحی
                        mySoilCodeTable_SoilCodeIndex_reference = BinaryResources.GetInt(176)
                        mySoilCodeTable_CaseCodeIndex_reference = -1
                        mySoilCodeTable_SoilCodeIndex = BinaryResources.GetInt(176)

                        nr = nr + 1
                        ' Each new row resizes the table and all four index arrays to exactly nr +
                        ' 1 rows, which keeps them parallel.
                        ReDim Preserve mySoilCodeTable(3, nr)
                        ReDim Preserve SoilCodeTableSoilCodeIndex(nr)
                        ReDim Preserve SoilCodeTableCaseCodeIndex(nr)
                        ReDim Preserve SoilCodeTableSectionIndex(nr)
                        ReDim Preserve SoilCodeTableStageIndex(nr)

                        SoilCodeTableSoilCodeIndex(nr) = mySoilCodeTable_SoilCodeIndex_reference
                        SoilCodeTableCaseCodeIndex(nr) = mySoilCodeTable_CaseCodeIndex_reference
                        SoilCodeTableSectionIndex(nr) = i
                        ' A stage index of -1 marks a row that stands for every stage of the
                        ' section.
                        SoilCodeTableStageIndex(nr) = -1

                        Dim NM As String = SelectedSections(i).Name
                        If ShowSectionNumberOnTable Then
                            NM = CStr(i) & " - " & NM
                        End If
                        mySoilCodeTable(0, nr) = NM
                        mySoilCodeTable(1, nr) = "All Stages"
                        mySoilCodeTable(2, nr) = "Using Multiple Codes"
                        mySoilCodeTable(3, nr) = "Using Multiple Codes"

                    Else
                        ' Stage 0's code and case become the reference. A stage that does not use
                        ' a soil code counts as (-1, -1), so a section where no stage uses a code
                        ' collapses into one row that shows "None".
                        mySoilCodeTable_SoilCodeIndex_reference = -1
                        mySoilCodeTable_CaseCodeIndex_reference = -1

                        If SelectedSections(i).Stages(0).SoilCode_Use Then
                            mySoilCodeTable_SoilCodeIndex_reference = SelectedSections(i).Stages(0).SoilCode_Index
                            mySoilCodeTable_CaseCodeIndex_reference = SelectedSections(i).Stages(0).SoilCode_Case
                        End If

                        Same_Stages = True

                        ' The loop starts at stage 0, which always matches itself. It stops at the
                        ' first stage whose code or case differs. Example: stages (2,1), (2,1),
                        ' (2,0) fail at j = 2, which produces three per-stage rows.
                        For j = 0 To SelectedSections(i).Stages.Count - 1

                            mySoilCodeTable_SoilCodeIndex = -1
                            mySoilCodeTable_CaseCodeIndex = -1

                            If SelectedSections(i).Stages(j).SoilCode_Use Then
                                mySoilCodeTable_SoilCodeIndex = SelectedSections(i).Stages(j).SoilCode_Index
                                mySoilCodeTable_CaseCodeIndex = SelectedSections(i).Stages(j).SoilCode_Case
                            End If

                            If mySoilCodeTable_SoilCodeIndex <> mySoilCodeTable_SoilCodeIndex_reference Then
                                Same_Stages = False
                                Exit For

                            ElseIf mySoilCodeTable_CaseCodeIndex <> mySoilCodeTable_CaseCodeIndex_reference Then
                                Same_Stages = False
                                Exit For

                            End If

                        Next

                        ' When every stage matches, the section gets one "All Stages" row whose
                        ' names come from the shared code and case.
                        If Same_Stages = True Then

                            'ایجاد ستون برای در جدول برای این مرحله اجرایی از یک مقطع طراحی
                            nr = nr + 1
                            ReDim Preserve mySoilCodeTable(3, nr)
                            ReDim Preserve SoilCodeTableSoilCodeIndex(nr)
                            ReDim Preserve SoilCodeTableCaseCodeIndex(nr)
                            ReDim Preserve SoilCodeTableSectionIndex(nr)
                            ReDim Preserve SoilCodeTableStageIndex(nr)

                            SoilCodeTableSoilCodeIndex(nr) = mySoilCodeTable_SoilCodeIndex_reference
                            SoilCodeTableCaseCodeIndex(nr) = mySoilCodeTable_CaseCodeIndex_reference
                            SoilCodeTableSectionIndex(nr) = i
                            SoilCodeTableStageIndex(nr) = -1

                            Dim NM As String = SelectedSections(i).Name
                            If ShowSectionNumberOnTable Then
                                NM = CStr(i) & " - " & NM
                            End If
                            mySoilCodeTable(0, nr) = NM
                            mySoilCodeTable(1, nr) = "All Stages"
                            If mySoilCodeTable_SoilCodeIndex_reference >= 0 Then
                                mySoilCodeTable(2, nr) = SoilCodeDefaults.Columns(mySoilCodeTable_SoilCodeIndex_reference).Name
                                ' The case name is looked up inside the chosen code column, so the
                                ' case index must be valid for that column.
                                mySoilCodeTable(3, nr) = SoilCodeDefaults.Columns(mySoilCodeTable_SoilCodeIndex_reference).Cases(mySoilCodeTable_CaseCodeIndex_reference).Name
                            Else
                                mySoilCodeTable(2, nr) = "None"
                                mySoilCodeTable(3, nr) = "-------"
                            End If


                        Else

                            ' When the stages differ, each stage gets its own row, labelled with
                            ' its index and name. The section and stage indexes are recorded for
                            ' these rows.
                            For j = 0 To SelectedSections(i).Stages.Count - 1

                                'ایجاد ستون برای در جدول برای این مرحله اجرایی از یک مقطع طراحی
                                nr = nr + 1
                                ReDim Preserve mySoilCodeTable(3, nr)
                                ReDim Preserve SoilCodeTableSoilCodeIndex(nr)
                                ReDim Preserve SoilCodeTableCaseCodeIndex(nr)
                                ReDim Preserve SoilCodeTableSectionIndex(nr)
                                ReDim Preserve SoilCodeTableStageIndex(nr)

                                SoilCodeTableSectionIndex(nr) = i
                                SoilCodeTableStageIndex(nr) = j

                                Dim NM As String = SelectedSections(i).Name
                                If ShowSectionNumberOnTable Then
                                    NM = CStr(i) & " - " & NM
                                End If
                                mySoilCodeTable(0, nr) = NM
                                mySoilCodeTable(1, nr) = CStr(j) & " - " & SelectedSections(i).Stages(j).Name

                                ' The reference variables are reset for each stage, so a stage
                                ' without a soil code shows "None" rather than the previous
                                ' stage's code.
                                mySoilCodeTable_SoilCodeIndex_reference = -1
                                mySoilCodeTable_CaseCodeIndex_reference = -1

                                If SelectedSections(i).Stages(j).SoilCode_Use Then
                                    mySoilCodeTable_SoilCodeIndex_reference = SelectedSections(i).Stages(j).SoilCode_Index
                                    mySoilCodeTable_CaseCodeIndex_reference = SelectedSections(i).Stages(j).SoilCode_Case
                                End If

                                If mySoilCodeTable_SoilCodeIndex_reference >= 0 Then
                                    mySoilCodeTable(2, nr) = SoilCodeDefaults.Columns(mySoilCodeTable_SoilCodeIndex_reference).Name
                                    mySoilCodeTable(3, nr) = SoilCodeDefaults.Columns(mySoilCodeTable_SoilCodeIndex_reference).Cases(mySoilCodeTable_CaseCodeIndex_reference).Name
                                Else
                                    mySoilCodeTable(2, nr) = "None"
                                    mySoilCodeTable(3, nr) = "-------"
                                End If

                            Next

                        End If

                    End If


                End With
            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' نمایش جدول کد مشخصات خاک تقویت برای مقاطع طراحی انتخاب شده
    ''' </summary>
    Public Sub GenerateSteelCodeTableAllDesignSections(ByRef SelectedSections() As DesignSection _
                                                  , ByRef mySoilCodeTable(,) As String _
                                                  , ByRef ShowSectionNumberOnTable As Boolean _
                                                  , ByRef SoilCodeTableSoilCodeIndex() As Integer _
                                                  , ByRef SoilCodeTableCaseCodeIndex() As Integer _
                                                  , ByRef SoilCodeTableSectionIndex() As Integer _
                                                  , ByRef SoilCodeTableStageIndex() As Integer _
                                                  )

        Dim i, j, nr As Integer
        ' UseWallFS is a flag and SteelwallFS an integer. Stage 0's values are the reference that
        ' every stage is compared against.
        Dim UseWallFS, UseWallFSj As Boolean
        Dim SteelwallFS, SteelwallFSj As Integer
        Dim Same_Stages As Boolean = True

        nr = -1

        Try

            For i = 0 To SelectedSections.GetUpperBound(0)

                UseWallFS = False
                SteelwallFS = 0
                j = 0
                ' Reading Stages(0) throws when a section has no stages. The outer Catch then
                ' stops processing the remaining sections.
                UseWallFS = SelectedSections(i).Stages(j).UseWallFS
                SteelwallFS = SelectedSections(i).Stages(j).FS_STR_Wall

                Same_Stages = True
                ' Compares each stage's flag and FS_STR_Wall value with stage 0's. Any difference
                ' makes the section list one row per stage.
                For j = 0 To SelectedSections(i).Stages.Count - 1
                    UseWallFSj = SelectedSections(i).Stages(j).UseWallFS
                    SteelwallFSj = SelectedSections(i).Stages(j).FS_STR_Wall

                    If UseWallFS <> UseWallFSj Then
                        Same_Stages = False
                        Exit For

                    ElseIf SteelwallFSj <> SteelwallFS Then
                        Same_Stages = False
                        Exit For

                    End If
                Next

                If Same_Stages = True Then
                    'ایجاد ستون برای در جدول برای این مرحله اجرایی از یک مقطع طراحی
                    nr = nr + 1
                    ReDim Preserve mySoilCodeTable(3, nr)
                    ReDim Preserve SoilCodeTableSoilCodeIndex(nr)
                    ReDim Preserve SoilCodeTableCaseCodeIndex(nr)
                    ReDim Preserve SoilCodeTableSectionIndex(nr)
                    ReDim Preserve SoilCodeTableStageIndex(nr)

                    ' CInt(True) is -1 and CInt(False) is 0. So an "All Stages" row stores -1 when
                    ' the flag is set and 0 when it is clear.
                    SoilCodeTableSoilCodeIndex(nr) = CInt(UseWallFS)
                    SoilCodeTableSectionIndex(nr) = i
                    SoilCodeTableStageIndex(nr) = -1

                    Dim NM As String = SelectedSections(i).Name
                    If ShowSectionNumberOnTable Then
                        NM = CStr(i) & " - " & NM
                    End If
                    mySoilCodeTable(0, nr) = NM
                    mySoilCodeTable(1, nr) = "All Stages"
                    ' Following that conversion, a clear flag shows the name of SoilCodeDefaults
                    ' column 0, and a set flag shows "None" and "-------".
                    If CInt(UseWallFS) >= 0 Then
                        mySoilCodeTable(2, nr) = SoilCodeDefaults.Columns(CInt(UseWallFS)).Name
                    Else
                        mySoilCodeTable(2, nr) = "None"
                        mySoilCodeTable(3, nr) = "-------"
                    End If

                Else
                    ' Per-stage rows follow the same layout: section name, "index - stage name",
                    ' and that stage's own flag converted as above.
                    For j = 0 To SelectedSections(i).Stages.Count - 1
                        'ایجاد ستون برای در جدول برای این مرحله اجرایی از یک مقطع طراحی
                        nr = nr + 1
                        ReDim Preserve mySoilCodeTable(3, nr)
                        ReDim Preserve SoilCodeTableSoilCodeIndex(nr)
                        ReDim Preserve SoilCodeTableCaseCodeIndex(nr)
                        ReDim Preserve SoilCodeTableSectionIndex(nr)
                        ReDim Preserve SoilCodeTableStageIndex(nr)

                        SoilCodeTableSectionIndex(nr) = i
                        SoilCodeTableStageIndex(nr) = j

                        Dim NM As String = SelectedSections(i).Name
                        If ShowSectionNumberOnTable Then
                            NM = CStr(i) & " - " & NM
                        End If
                        mySoilCodeTable(0, nr) = NM
                        mySoilCodeTable(1, nr) = CStr(j) & " - " & SelectedSections(i).Stages(j).Name

                        UseWallFS = SelectedSections(i).Stages(j).UseWallFS
                        ' The index array stores the converted flag for this stage, so each row's
                        ' value matches what its name column shows.
                        SoilCodeTableSoilCodeIndex(nr) = CInt(UseWallFS)

                        If CInt(UseWallFS) >= 0 Then
                            mySoilCodeTable(2, nr) = SoilCodeDefaults.Columns(CInt(UseWallFS)).Name
                        Else
                            mySoilCodeTable(2, nr) = "None"
                            mySoilCodeTable(3, nr) = "-------"
                        End If

                    Next
                End If

            Next


        Catch ex As Exception

        End Try

    End Sub

#End Region

End Module
