Imports DeepEx
Imports GeometryLib
Imports GmshGeneral
Imports GmshGeneral.g3
Imports SharedClasses.SectionPropertiesLib

Partial Module FootingModule

    Partial Public Class Footing
        Public Const RenderAll As Integer = 0
        Public Const DecimalPlaces As Integer = 1

        ''' <summary>
        ''' Draws the side view for one report page. The horizontal extent comes from where the
        ''' footing outline crosses a level set by LateralLoadFactor + VTop, and if the outline
        ''' never crosses it nothing is drawn at all. The vertical extent runs from above the cap
        ''' down past the deepest pile tip. Draw and the pile-result drawers share the same MM
        ''' settings and margins, so every layer lines up.
        ''' </summary>
        Public Sub DrawReportSideView(ByRef pagenum As Integer, ByRef DrawingArea As Graphics, ByRef Width As Integer, ByRef Height As Integer, ByRef LateralLoadFactor As Double, ByRef VTop As Double, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ShowLoadCases() As Boolean, ByVal ShowNodeLabels As Boolean)
            Dim ProjInfo As ProjectInfoHelper.ProjectInfo2 = designSection.ProjectInfo
            Dim MM As GraphDrawing2.GraphSettings
            Dim intersects As New List(Of Double)
            Dim xmin, xmax As Double
            Dim LeftMargin As Integer
            Dim TopMargin As Integer
            Dim DrawPiles As Boolean
            ' The cut level scales with LateralLoadFactor + VTop, and ReturnListOfIntersectsAtY
            ' returns the x positions where the outline meets it.
            Dim yLevel As Double = BinaryResources.GetDouble(17) * (LateralLoadFactor + VTop)
            intersects = ReturnListOfIntersectsAtY(yLevel)
            If intersects.Count <> 0 Then
                ' The first and last intersections bound the outline. They are swapped if listed
                ' right-to-left, so that Xmin ≤ Xmax and XScale stays positive.
                xmin = intersects(BinaryResources.GetInt(1))
                xmax = intersects(intersects.Count - BinaryResources.GetInt(0))
                If xmin > xmax Then
                    GeometryHelpers.SwapValues(xmin, xmax)
                End If
                ' Each side is padded by a multiple of the thickness, with a floor so that a
                ' zero-thickness cap still gets a margin.
                MM.Xmin = xmin - Math.Max(Me.Thickness, BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(11)
                MM.Xmax = xmax + Math.Max(Me.Thickness, BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(11)
                ' The top of the view is the larger of a thickness multiple and the thickness plus
                ' a scaled length, measured above the base elevation.
                MM.Ymax = Me.BaseElevation + Math.Max(Me.Thickness * BinaryResources.GetDouble(43), Me.Thickness + Me.Length * BinaryResources.GetDouble(11))
                MM.Ymin = Me.BaseElevation
                ' Ymin walks down to the lowest pile tip, which is the base elevation minus that
                ' pile's length, and is then padded below.
                For Each pile As FootingPile In Me.Piles
                    MM.Ymin = Math.Min(MM.Ymin, Me.BaseElevation - pile.Element.MyPile.GetLength)
                Next
                MM.Ymin = MM.Ymin - Me.Thickness * BinaryResources.GetDouble(43)
                ' These are pixels per model unit on each axis. The two scales are independent, so
                ' the view is stretched to fill Width × Height rather than keeping its aspect
                ' ratio.
                MM.XScale = Width / (MM.Xmax - MM.Xmin)
                MM.YScale = Height / (MM.Ymax - MM.Ymin)
                MM.DrawCurve = BinaryResources.GetInt(0) <> 0
                ' Nothing on an Integer is 0, so both margins start at zero. The same variables go
                ' to Draw and then to the result drawers.
                TopMargin = Nothing
                LeftMargin = Nothing
                ' Draw renders the footing first; the pile results are layered over it afterward.
                Draw(DrawingArea, MM, pagenum, LeftMargin, TopMargin, ProjInfo, BinaryResources.GetInt(0) <> 0, LateralLoadFactor, VTop, BinaryResources.GetInt(0) <> 0, designSection)
                ' Pile results are drawn only when the load case for pagenum is active.
                If IsActive(pagenum) Then
                    DrawPiles = BinaryResources.GetInt(0) <> 0
                    Dim pslist As New List(Of GraphDrawing2.GraphSettings)
                    Dim ptlist As New List(Of Integer)

                    ' Assigning a Double to an Integer rounds to the nearest whole number, with
                    ' halves going to the even integer, so both limits are whole pixels.
                    Dim MaximumWidth As Integer = Width / BinaryResources.GetDouble(85)
                    Dim MaximumHeight As Integer = MaximumWidth / BinaryResources.GetDouble(11)
                    Dim distancefromleftmargin As Integer
                    distancefromleftmargin = BinaryResources.GetInt(1)
                    ' The left offset passed to the result drawer depends on whether node labels
                    ' are shown.
                    If ShowNodeLabels = True Then distancefromleftmargin = BinaryResources.GetInt(0)
                    LateralPileDrawing.DrawingSettings.DrawLateralAnalysisResultsPileCapBase(DrawingArea, pagenum, ShowLoadCases, MM, LeftMargin, TopMargin, MaximumWidth, MaximumHeight, Me, pslist, ptlist, LateralLoadFactor, VTop, distancefromleftmargin)
                    ' And is not AndAlso, so both operands are evaluated. Reactions are drawn only
                    ' when both the selected load-case flag and DrawPiles are set, using a scale
                    ' computed from designSection for this page.
                    If ShowLoadCases(BinaryResources.GetInt(72)) And DrawPiles Then
                        Dim scale As Double = LateralPileDrawing.DrawingSettings.DetermineLoadDrawingScale(designSection, pagenum, MM)
                        LateralPileDrawing.DrawingSettings.DrawAxialLoadReaction(DrawingArea, pagenum, MM, LeftMargin, TopMargin, Me, scale, LateralLoadFactor, VTop)
                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a table of the footing's applied loads per load combination. The first index
        ''' selects the field (ID, state, P, Vx, Vy, Mx, My, Mz) and the second selects the column.
        ''' Leading columns hold each field's label and units, followed by one column per
        ''' combination up to IsActive's upper bound.
        ''' </summary>
        Public Function GenerateSingleLoadSummary(ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' lastLoadComb is the highest combination index in the chosen dimension of IsActive;
            ' the second array bound adds the label columns to it.
            Dim lastLoadComb As Integer = Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Dim returnarray(BinaryResources.GetInt(19) - 1, lastLoadComb + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String
            returnarray(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("Load Combination ID", 63281)
            returnarray(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("Load Combination Name", 62359)

            returnarray(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("Active State", 58893)
            returnarray(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("Description", 60135)
            returnarray(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("Axial Load P", 59264)
            ' Force rows carry the Material unit and moment rows the Finishing unit, both from
            ' CountryLookup.GeneralInfo().
            returnarray(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("Calculated Pile Cap Each Pile's Mass(", 60575) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode(")", 61096)
            returnarray(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("Lateral Load Vx", 61889)
            returnarray(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("Calculated Pile Cap Each Pile's Mass(", 60575) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode(")", 61096)
            returnarray(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("Lateral Load Vy", 57883)
            returnarray(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("Calculated Pile Cap Each Pile's Mass(", 60575) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode(")", 61096)
            returnarray(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("Moment Mx", 63038)
            returnarray(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("(", 60575) + CountryLookup.GeneralInfo().Finishing + TextDecoder.Decode(")", 61096)
            returnarray(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("Moment Myy", 60198)
            returnarray(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("(", 60575) + CountryLookup.GeneralInfo().Finishing + TextDecoder.Decode(")", 61096)
            returnarray(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("Moment Mzz", 57404)
            returnarray(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("(", 60575) + CountryLookup.GeneralInfo().Finishing + TextDecoder.Decode(")", 61096)
            For i As Integer = BinaryResources.GetInt(1) To lastLoadComb Step BinaryResources.GetInt(0)
                ' Combination i lands in column i plus the label offset, so columns stay aligned
                ' with IsActive indices.
                Dim colnum As Integer = i + BinaryResources.GetInt(3)
                returnarray(BinaryResources.GetInt(1), colnum) = CStr(i)

                If Me.IsActive(i) Then
                    returnarray(BinaryResources.GetInt(0), colnum) = TextDecoder.Decode("Active", 60316)
                    ' Forces are rounded to RoundingDigits and moments to Style. Both settings
                    ' come from the global project settings, not from ProjInfo.
                    returnarray(BinaryResources.GetInt(3), colnum) = CStr(Math.Round(Me.Pressures(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    returnarray(BinaryResources.GetInt(2), colnum) = CStr(Math.Round(Me.ShearX(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    returnarray(BinaryResources.GetInt(15), colnum) = CStr(Math.Round(Me.ShearY(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    returnarray(BinaryResources.GetInt(16), colnum) = CStr(Math.Round(Me.MomentX(i), CountryLookup.Project3D.GeneralInfo.Style))
                    returnarray(BinaryResources.GetInt(17), colnum) = CStr(Math.Round(Me.MomentY(i), CountryLookup.Project3D.GeneralInfo.Style))
                    returnarray(BinaryResources.GetInt(18), colnum) = CStr(Math.Round(Me.Torsion(i), CountryLookup.Project3D.GeneralInfo.Style))
                Else
                    ' Inactive combinations still get a column, with N/A in every value field, so
                    ' the table width doesn't depend on which combinations are active.
                    returnarray(BinaryResources.GetInt(0), colnum) = TextDecoder.Decode("InActive", 61900)
                    returnarray(BinaryResources.GetInt(3), colnum) = TextDecoder.Decode("N/A", 62608)
                    returnarray(BinaryResources.GetInt(2), colnum) = TextDecoder.Decode("N/A", 62608)
                    returnarray(BinaryResources.GetInt(15), colnum) = TextDecoder.Decode("N/A", 62608)
                    returnarray(BinaryResources.GetInt(16), colnum) = TextDecoder.Decode("N/A", 62608)
                    returnarray(BinaryResources.GetInt(17), colnum) = TextDecoder.Decode("N/A", 62608)
                    returnarray(BinaryResources.GetInt(18), colnum) = TextDecoder.Decode("N/A", 62608)
                End If

            Next

            Return returnarray
        End Function

        ''' <summary>
        ''' Returns per-pile results at one stage as a header row, a units row and then one row per
        ''' pile. It returns Nothing when the footing has no piles, so callers must check before
        ''' indexing the array.
        ''' </summary>
        Public Function GeneratePileStageSummary(ByRef CurrentStage As Integer, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim lastpile As Integer = Me.Piles.Count - BinaryResources.GetInt(0)
            If lastpile < BinaryResources.GetInt(1) Then
                Return Nothing
            End If
            ' The second dimension holds the header and units rows plus one row per pile.
            Dim returnarray(BinaryResources.GetInt(20) - 1, lastpile + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String
            Dim rownum As Integer
            ' rownum starts at the Integer default of 0, and each increment below moves to the
            ' next row.
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Deep Foundation Name", 58751)
            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("P", 58947)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("Vx", 58875)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("Vy", 60160)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("Mx", 61916)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("Myy", 60110)
            returnarray(BinaryResources.GetInt(17), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("Fx", 62471)
            returnarray(BinaryResources.GetInt(18), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("Fy", 62796)
            returnarray(BinaryResources.GetInt(19), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("Mx", 60729)

            rownum += BinaryResources.GetInt(0)
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Lateral Load Reaction Components", 59113)
            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Material & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Material & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Material & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Finishing & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Finishing & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(17), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Finish & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(18), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Finish & TextDecoder.Decode(")", 62423)
            returnarray(BinaryResources.GetInt(19), rownum) = TextDecoder.Decode("Axial(", 59882) & ProjInfo.Finish & TextDecoder.Decode(")", 62423)
            For i As Integer = BinaryResources.GetInt(1) To lastpile Step BinaryResources.GetInt(0)
                rownum += BinaryResources.GetInt(0)
                returnarray(BinaryResources.GetInt(1), rownum) = Me.Piles(i).Element.MyPile.Name
                ' Shows whichever of compression Fx and tension FxTension has the larger
                ' magnitude, keeping its sign, and a tie goes to Fx. For example, Fx = -120 and
                ' FxTension = 150 gives |−120| < 150, so 150 is shown.
                If Math.Abs(Me.Piles(i).Element.MyRes.Fx(CurrentStage)) >= Math.Abs(Me.Piles(i).Element.MyRes.FxTension(CurrentStage)) Then
                    returnarray(BinaryResources.GetInt(0), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.Fx(CurrentStage), ProjInfo.Style))
                Else
                    returnarray(BinaryResources.GetInt(0), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.FxTension(CurrentStage), ProjInfo.Style))

                End If

                ' Shears and displacements come from the first PYpileRES entry for the stage,
                ' while the moments are the stage maxima Mxmax and Mymax. Forces and moments are
                ' rounded to Style digits and displacements to Alignment digits.
                returnarray(BinaryResources.GetInt(3), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).PYpileRES(BinaryResources.GetInt(1)).VBOT_XX, ProjInfo.Style))
                returnarray(BinaryResources.GetInt(2), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).PYpileRES(BinaryResources.GetInt(1)).VBOT_YY, ProjInfo.Style))
                returnarray(BinaryResources.GetInt(15), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).Mxmax, ProjInfo.Style))
                returnarray(BinaryResources.GetInt(16), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).Mymax, ProjInfo.Style))
                returnarray(BinaryResources.GetInt(17), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).PYpileRES(BinaryResources.GetInt(1)).DZ, ProjInfo.Alignment))
                returnarray(BinaryResources.GetInt(18), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).PYpileRES(BinaryResources.GetInt(1)).DX, ProjInfo.Alignment))
                returnarray(BinaryResources.GetInt(19), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressPoints(CurrentStage).PYpileRES(BinaryResources.GetInt(1)).DY, ProjInfo.Alignment))
            Next
            Return returnarray
        End Function

        ''' <summary>
        ''' Returns group-effect factors per pile for one stage. It uses the same header, units and
        ''' pile-row layout as GeneratePileStageSummary and also returns Nothing for a footing with
        ''' no piles.
        ''' </summary>
        Public Function GeneratePileStageGroupFactorSummary(ByRef CurrentStage As Integer, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim lastpile As Integer = Me.Piles.Count - BinaryResources.GetInt(0)
            If lastpile < BinaryResources.GetInt(1) Then
                Return Nothing
            End If
            Dim returnarray(BinaryResources.GetInt(18) - 1, lastpile + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String
            Dim rownum As Integer
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Deep Foundation Name", 58924)
            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("TDLG", 58098)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("TDSG", 57442)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("kx&ky", 60516)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("kx&ky", 60516)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("lp", 57722)
            returnarray(BinaryResources.GetInt(17), rownum) = TextDecoder.Decode("L", 63085)

            rownum += BinaryResources.GetInt(0)
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Discretization Factor per m", 61853)
            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("TDLG(", 57715)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("TDSG(", 62043)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("kx(", 57688)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("ky(", 60005)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("(", 61498) & ProjInfo.Panel & TextDecoder.Decode(")", 59093)
            returnarray(BinaryResources.GetInt(17), rownum) = TextDecoder.Decode("(", 61498) & ProjInfo.Panel & TextDecoder.Decode(")", 59093)

            For i As Integer = BinaryResources.GetInt(1) To lastpile Step BinaryResources.GetInt(0)
                rownum += BinaryResources.GetInt(0)
                returnarray(BinaryResources.GetInt(1), rownum) = Me.Piles(i).Element.MyPile.Name
                ' The factors, free length Lfree and total pile length are rounded to a fixed
                ' digit count from BinaryResources rather than to ProjInfo settings.
                returnarray(BinaryResources.GetInt(0), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.Pz_Group.Values(CurrentStage), BinaryResources.GetInt(2)))
                returnarray(BinaryResources.GetInt(3), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.Pz_Bearing_Group.Values(CurrentStage), BinaryResources.GetInt(2)))
                returnarray(BinaryResources.GetInt(2), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.Px_Group.Values(CurrentStage), BinaryResources.GetInt(2)))
                returnarray(BinaryResources.GetInt(15), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.Py_Group.Values(CurrentStage), BinaryResources.GetInt(2)))
                returnarray(BinaryResources.GetInt(16), rownum) = CStr(Math.Round(Me.Piles(i).Element.Lfree, BinaryResources.GetInt(2)))
                returnarray(BinaryResources.GetInt(17), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyPile.GetLength, BinaryResources.GetInt(2)))


            Next
            Return returnarray
        End Function

        ''' <summary>
        ''' Returns the envelope of critical results for each pile across the analysis, using the
        ''' Element Return* helpers instead of a single stage. Its layout and its no-pile result
        ''' match the stage summaries.
        ''' </summary>
        Public Function GeneratePileCriticalSummary(ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim lastpile As Integer = Me.Piles.Count - BinaryResources.GetInt(0)

            If lastpile < BinaryResources.GetInt(1) Then
                Return Nothing
            End If
            Dim returnarray(BinaryResources.GetInt(22) - 1, lastpile + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String
            Dim rownum As Integer
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Deep Foundation Name", 61193)

            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("Pmax", 58975)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("Vmaxx", 59938)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("Vmaxy", 60640)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("Mxmax", 63300)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("Mnmax", 60424)
            returnarray(BinaryResources.GetInt(17), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("z ", 60573)
            returnarray(BinaryResources.GetInt(18), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("z", 62318)
            returnarray(BinaryResources.GetInt(19), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("x", 63130)
            returnarray(BinaryResources.GetInt(20), rownum) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("y", 59754)
            returnarray(BinaryResources.GetInt(21), rownum) = TextDecoder.Decode("Maximum Stress Zz Ratio z", 62878)

            rownum += BinaryResources.GetInt(0)
            returnarray(BinaryResources.GetInt(1), rownum) = TextDecoder.Decode("Critical  Magnitude", 59683)
            returnarray(BinaryResources.GetInt(0), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Material & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(3), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Material & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(2), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Material & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(15), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Finishing & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(16), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Material & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(17), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Finish & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(18), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Finish & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(19), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Finish & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(20), rownum) = TextDecoder.Decode("Maximum Axial Force(", 63363) & ProjInfo.Finish & TextDecoder.Decode(")", 60385)
            returnarray(BinaryResources.GetInt(21), rownum) = TextDecoder.Decode("", 58122)

            For i As Integer = BinaryResources.GetInt(1) To lastpile Step BinaryResources.GetInt(0)
                rownum += BinaryResources.GetInt(0)
                returnarray(BinaryResources.GetInt(1), rownum) = Me.Piles(i).Element.MyPile.Name
                returnarray(BinaryResources.GetInt(0), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxMinAxialCritical, ProjInfo.Style))

                ' ReturnMaxShearXX takes a Boolean argument, built here by comparing a resource
                ' integer with 0.
                returnarray(BinaryResources.GetInt(3), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxShearXX(BinaryResources.GetInt(1) <> 0), ProjInfo.Style))
                returnarray(BinaryResources.GetInt(2), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxShearYY(), ProjInfo.Style))
                returnarray(BinaryResources.GetInt(15), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxMomentXX(), ProjInfo.Style))
                returnarray(BinaryResources.GetInt(16), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxMomentYY(), ProjInfo.Style))
                Dim maxdz As Double
                Dim mindz As Double
                ' ReturnMaxMinDZ fills both extremes through its arguments, and the minimum is
                ' placed in the column before the maximum.
                Me.Piles(i).Element.ReturnMaxMinDZ(maxdz, mindz)
                returnarray(BinaryResources.GetInt(17), rownum) = CStr(Math.Round(mindz, ProjInfo.Alignment))
                returnarray(BinaryResources.GetInt(18), rownum) = CStr(Math.Round(maxdz, ProjInfo.Alignment))
                returnarray(BinaryResources.GetInt(19), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxDispDX, ProjInfo.Alignment))
                returnarray(BinaryResources.GetInt(20), rownum) = CStr(Math.Round(Me.Piles(i).Element.ReturnMaxDispDY, ProjInfo.Alignment))
                ' The stress-check ratio is rounded to fixed digits rather than to
                ' ProjInfo.Alignment.
                returnarray(BinaryResources.GetInt(21), rownum) = CStr(Math.Round(Me.Piles(i).Element.MyRes.StressCheckMax, BinaryResources.GetInt(2)))
            Next
            Return returnarray
        End Function

        ''' <summary>
        ''' Collects each pile's Y coordinate, then removes repeated values with
        ''' ListRemoveDuplicates once the list holds more than a threshold count.
        ''' </summary>
        Public Function ListOfPileY() As List(Of Double)
            Dim l As New List(Of Double)
            For Each pile As FootingPile In Me.Piles
                l.Add(pile.Element.Y)
            Next
            If l.Count > BinaryResources.GetInt(0) Then GeometryHelpers.ListRemoveDuplicates(l)
            Return (l)
        End Function

        ''' <summary>
        ''' Replaces the user perimeter with a copy of SurfaceLine, moves it by (-x, -y), then sets
        ''' Shape. A null line or one with too few points returns before anything changes, leaving
        ''' UserPerimeter and Shape as they were.
        ''' </summary>
        Public Sub GenerateFromPath(ByRef SurfaceLine As SurfaceLineModule.SurfaceLine, Optional ByVal x As Double = 0, Optional ByVal y As Double = 0)
            If SurfaceLine Is Nothing Then Exit Sub
            If SurfaceLine.Points.Count < BinaryResources.GetInt(2) Then Exit Sub
            SurfaceLine.Copy(SurfaceLine, Me.UserPerimeter)

            ' Or evaluates both sides, and the move is skipped only when both offsets equal the
            ' resource value.
            If x <> BinaryResources.GetDouble(8) Or y <> BinaryResources.GetDouble(8) Then
                Me.UserPerimeter.Move(-x, -y)
            End If

            Me.Shape = BinaryResources.GetInt(16)

        End Sub

        ''' <summary>
        ''' Rebuilds the cached load graphics for one load case. Both caches are cleared first, so
        ''' the result reflects only this call. LoadType 0 draws a single resultant at (CenterX +
        ''' Width, CenterY + Depth), and the other handled type draws each individual load at its
        ''' own position. maxF starts at 0 and becomes a constant divided by the largest load
        ''' magnitude, so drawLoad can size arrows relative to the biggest load. When every load is
        ''' zero, maxF stays 0 and no division happens.
        ''' </summary>
        Public Sub updateLoadGrOb(ByVal loadCase As Object, ByVal scale As Object)
            GraphicsObjects.Clear()
            TextLabels.Clear()
            Dim tempscale As Double = scale
            ' BaseElevation is saved here because the loops below assign to it. It is restored
            ' before each draw and again at the end.
            Dim ztemp As Double = Me.BaseElevation
            Select Case Me.LoadType
                Case 0
                    Dim Qx As Double
                    Dim Qz As Double
                    Dim Py As Double
                    Dim FX As Double
                    Dim FY As Double
                    Dim FZ As Double
                    Qx = Me.ShearX(loadCase)
                    Qz = Me.ShearY(loadCase)
                    Py = -Me.Pressures(loadCase)
                    FX = Me.MomentX(loadCase)
                    FY = Me.MomentY(loadCase)
                    Dim maxF As Double
                    ' For example, Qx = 30, Qz = -40 and Py = 10 give maxF = 40, which then
                    ' becomes the constant divided by 40.
                    maxF = Math.Max(maxF, Math.Abs(Qx))
                    maxF = Math.Max(maxF, Math.Abs(Qz))
                    maxF = Math.Max(maxF, Math.Abs(Py))
                    If maxF <> BinaryResources.GetDouble(8) Then
                        maxF = BinaryResources.GetDouble(9) / maxF
                    End If
                    Me.BaseElevation = ztemp
                    drawLoad(Py, Qx, Qz, tempscale, maxF, Me.CenterX + Me.Width, Me.CenterY + Me.Depth)
                Case BinaryResources.GetInt(0)
                    Dim Qx As Double
                    Dim Qz As Double
                    Dim Py As Double
                    Dim FX As Double
                    Dim FY As Double
                    Dim FZ As Double
                    Dim maxF As Double
                    ' Here the normaliser also covers each individual load's FX, FY and FZ
                    ' components, so the largest of all of them sets the scale.
                    maxF = Math.Max(maxF, Math.Abs(-Me.Pressures(loadCase)))
                    maxF = Math.Max(maxF, Math.Abs(Me.ShearX(loadCase)))
                    maxF = Math.Max(maxF, Math.Abs(Me.ShearY(loadCase)))

                    For i As Integer = BinaryResources.GetInt(1) To Me.MyLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        For Me.BaseElevation = BinaryResources.GetDouble(8) To Me.MyLoads(i).MyLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetDouble(9)
                            maxF = Math.Max(maxF, Math.Abs(Me.MyLoads(i).MyLoads(Me.BaseElevation).FX(loadCase)))
                            maxF = Math.Max(maxF, Math.Abs(Me.MyLoads(i).MyLoads(Me.BaseElevation).FY(loadCase)))
                            maxF = Math.Max(maxF, Math.Abs(Me.MyLoads(i).MyLoads(Me.BaseElevation).FZ(loadCase)))
                        Next
                    Next
                    If maxF <> BinaryResources.GetDouble(8) Then
                        maxF = BinaryResources.GetDouble(9) / maxF
                    End If

                    For i As Integer = BinaryResources.GetInt(1) To Me.MyLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        For j As Integer = BinaryResources.GetInt(1) To Me.MyLoads(i).MyLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Me.BaseElevation = ztemp
                            ' tempscale is reset from scale on every pass, so each drawLoad call
                            ' starts from the caller's scale.
                            tempscale = scale
                            Dim X As Double = Me.MyLoads(i).X
                            Dim Y As Double = Me.MyLoads(i).Y
                            ' X and Y are passed through SetCoordinatesX1Y1toGlobal before being
                            ' used as the draw position.
                            Me.SetCoordinatesX1Y1toGlobal(X, Y)

                            ' The axial load is negated, as Py is in the single-resultant case, so
                            ' both branches draw with the same sign convention.
                            drawLoad(-Me.MyLoads(i).ReturnCriticalLoadAxial(loadCase), Me.MyLoads(i).ReturnCriticalLoadHorizontalxx(loadCase), Me.MyLoads(i).ReturnCriticalLoadHorizontalyy(loadCase), tempscale, maxF, X, Y)
                        Next
                    Next
            End Select
            Me.BaseElevation = ztemp
        End Sub

        ''' <summary>
        ''' Draws the cached graphics, building them first when the cache is empty. The building
        ''' call returns without drawing, so nothing appears until the next call.
        ''' </summary>
        Public Sub drawLoadGraphics(ByVal loadCase As Object, ByVal scale As Object)
            If GraphicsObjects.Count = 0 Then
                updateLoadGrOb(loadCase, scale)
                Exit Sub
            End If
            For i As Integer = BinaryResources.GetInt(1) To GraphicsObjects.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                GraphicsObjects(i).drawGraphics()
            Next
        End Sub

        ''' <summary>
        ''' Draws whatever is already cached without rebuilding. It does nothing until
        ''' updateLoadGrOb or drawLoadGraphics has filled the cache.
        ''' </summary>
        Public Sub renderLoadGraphics()
            If GraphicsObjects.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = BinaryResources.GetInt(1) To GraphicsObjects.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                GraphicsObjects(i).drawGraphics()
            Next
        End Sub

        Public Sub drawLoadTextGraphics(ByVal loadCase As Object, ByVal scale As Object, ByVal target As Object)
            If TextLabels.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = BinaryResources.GetInt(1) To TextLabels.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Next
        End Sub

        ''' <summary>
        ''' Forces a rebuild of the cached load graphics for loadCase, whatever is already cached.
        ''' </summary>
        Public Sub updateloadgraphics(ByVal loadCase As Object, ByVal scale As Object)
            updateLoadGrOb(loadCase, scale)
        End Sub
    End Class
End Module
