Partial Module ReportModule
    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds a small report for one fin configuration: the name, web thickness and plate count
        ''' as text lines, then either a diameter and length line for the linear profile type or the
        ''' table from GenerateUserPTtable. LP.Alignment is passed to Math.Round as the number of
        ''' decimal places, and LP.Finish is appended as the unit text. Any exception returns
        ''' Nothing, so a caller gets either the whole report or Nothing.
        ''' </summary>
        Public Shared Function GenerateFinConfgig(ByRef FinFig As PileFinModule.PileFinConfiguration, ByRef LP As ProjectInfoHelper.ProjectInfo2) As DevExpress.XtraReports.UI.XtraReport
            Dim _doc As New Reports.XtraReportBuilder
            Try
                _doc.addText(0, "개발 제원:" & FinFig.NAME, BodyFont)
                _doc.addText(0, "깊이:" & Math.Round(FinFig.WebThickness, LP.Alignment) & LP.Finish, BodyFont)
                _doc.addText(0, "개발 블록수:" & FinFig.NPLATES, BodyFont)
                If FinFig.PROFILE_TYPE = PileFinModule.PileFinConfiguration.ProfileTypeLinear Then
                    _doc.addText(0, "단면형태 : 원형," & " 사이즈: D=" & Math.Round(FinFig.Diameter, LP.Alignment) & LP.Finish & ",L=" & Math.Round(FinFig.Length, LP.Alignment) & LP.Finish, BodyFont)
                Else
                    ' Non-linear profiles are shown as a table. When GenerateUserPTtable returns
                    ' Nothing, the report holds only the three text lines above.
                    Dim mtable As String(,) = FinFig.GenerateUserPTtable(LP)
                    If mtable IsNot Nothing Then
                        ' widths gets one entry per index of the table's first dimension, which
                        ' addTable takes as its columns. For example, GetUpperBound(0) = 3 gives
                        ' four columns. ArraySetVal is then given 88 as the width value.
                        Dim widths(mtable.GetUpperBound(0)) As Integer
                        GeometryHelpers.ArraySetVal(widths, 88)
                        _doc.addTable(0, widths, mtable, DevExpress.XtraPrinting.BorderSide.All, UnitConversions.LabelFont, 1, True)
                    End If
                End If
                Return _doc.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Turns the Strains/Capacities envelope of a SectionState into a picture. A
        ''' CorrelationValuePicker is set up and given one black curve, its graph is captured as an
        ''' Image, and that image is copied onto a white 340×65 bitmap and appended to the caller's
        ''' builder. The image is the only thing added to _doc, and nothing is returned.
        ''' </summary>
        Public Shared Sub AddDetaileSectionEnvelopeToReport(ByRef _doc As Reports.XtraReportBuilder, ByRef Env As SectionAnalysis.SectionState, Optional Title As String = "")
            Dim CORR3 As New correlationControl.CorrelationValuePicker

            CORR3.GraphControl.GraphPane.Border.IsVisible = False
            CORR3.GraphControl.GraphPane.Border.IsVisible = False


            ' 350 * 8.03 evaluates to 2810.5 before it is assigned to Width.
            CORR3.Width = 350 * 8.03
            CORR3.Height = 65

            ' When Title is empty, the graph keeps a single-space title. A non-empty Title
            ' replaces it.
            CORR3.GraphTitle = " "
            If Title <> "" Then
                CORR3.GraphTitle = Title
            End If
            ' Both axis labels take their unit text from CountryLookup.GeneralInfo: Packaging on
            ' the x axis and Material on the y axis.
            CORR3.XAxisTitle = "반경[" & CountryLookup.GeneralInfo.Packaging & ",-]"
            CORR3.YAxisTitle = "전단[" & CountryLookup.GeneralInfo.Material & ",-]"

            ' Strains supply the x values and Capacities the y values of the single curve.
            Dim CC23 As New correlationControl.GraphCurve("CURVE", Color.Black, Env.Strains, Env.Capacities)
            CORR3.addCurve(CC23)

            ' The image is captured after addCurve, so it contains the curve.
            Dim T1 As Image = CORR3.GraphControl.GetImage


            ' The bitmap is cleared to white and the graph is drawn at its top-left corner.
            ' Anything beyond 340×65 pixels falls outside the bitmap.
            Dim b3 As New Bitmap(340, 65)
            Dim g3 As Graphics = Graphics.FromImage(b3)
            g3.Clear(Color.White)
            g3.DrawImage(T1, 0, 0)
            _doc.addImage(0, b3)
        End Sub

        ''' <summary>
        ''' Builds the helical pile report for one anchor. It writes a 16-column property table, a
        ''' plate table and text per anchor, an optional concrete subreport with a section envelope,
        ''' and the HELICALS/ANALYSIS text block. When the anchor has fins, it adds the fin offset,
        ''' the angle and the matching fin configuration subreport. Any exception discards
        ''' everything built so far and returns Nothing.
        ''' </summary>
        Public Shared Function Helicals(ByVal anchor As MOD_Helical.Helical_Anchor) As DevExpress.XtraReports.UI.XtraReport
            Dim _doc As New Reports.XtraReportBuilder
            Try
                ' psize fixes the number of data rows at psize + 1. At 0, both loops below run
                ' once, for the single anchor.
                Dim psize As Integer = 0

                _doc.addSpace(4)
                SelectConfigTextByIndex(349)
                SelectConfigTextByIndex(1537)

                ' Sixteen widths, one per column of cell0: 45 for the first column and 37 for each
                ' of the other fifteen.
                Dim W1 As Integer() = {45, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37, 37}
                ' cell0 is indexed (column, row) and has 16 columns. Row 0 holds the names, row 1
                ' the symbols with units, and rows from 2 hold anchor values, so psize 0 gives
                ' three rows.
                Dim cell0(15, psize + 2) As String
                cell0(0, 0) = "블록번호"
                cell0(1, 0) = "항복강도"
                cell0(2, 0) = "Fu"
                cell0(3, 0) = "외경"
                cell0(4, 0) = "두께/D"
                cell0(5, 0) = "단면적"
                cell0(6, 0) = "단면2차모멘트"
                cell0(7, 0) = "단면계수"
                cell0(8, 0) = "소성계수"
                cell0(9, 0) = "뒤틀림상수"
                cell0(10, 0) = "회전반경"
                cell0(11, 0) = "Ty"
                cell0(12, 0) = "Tp"
                cell0(13, 0) = "샤프트마찰"
                cell0(14, 0) = "말단"
                cell0(15, 0) = "헬릭스개수"

                cell0(0, 1) = "재질"
                cell0(1, 1) = "Fy[" & CountryLookup.GeneralInfo.Solvent & "]"
                cell0(2, 1) = "Fu[" & CountryLookup.GeneralInfo.Solvent & "]"
                cell0(3, 1) = "D[" & CountryLookup.GeneralInfo.Finish & "]"
                cell0(4, 1) = "t[" & CountryLookup.GeneralInfo.Finish & "]"
                cell0(5, 1) = "A[" & CountryLookup.GeneralInfo.Texture & "]"
                cell0(6, 1) = "I[" & CountryLookup.GeneralInfo.Primer & "]"
                cell0(7, 1) = "S[" & CountryLookup.GeneralInfo.Pattern & "]"
                cell0(8, 1) = "Z[" & CountryLookup.GeneralInfo.Pattern & "]"
                cell0(9, 1) = "J[" & CountryLookup.GeneralInfo.Primer & "]"
                cell0(10, 1) = "r[" & CountryLookup.GeneralInfo.Finish & "]"
                cell0(11, 1) = "Ty[" & CountryLookup.GeneralInfo.Packaging & "]"
                cell0(12, 1) = "Tp[" & CountryLookup.GeneralInfo.Packaging & "]"
                cell0(13, 1) = "Qs[" & CountryLookup.GeneralInfo.Material & "]"
                cell0(14, 1) = "Qp[" & CountryLookup.GeneralInfo.Material & "]"
                cell0(15, 1) = "Nhelix"
                For i = 0 To psize
                    cell0(0, i + 2) = anchor.Name
                    cell0(1, i + 2) = Math.Round(anchor.Fy, 2).ToString
                    cell0(2, i + 2) = Math.Round(anchor.Fu, 2).ToString
                    cell0(3, i + 2) = Math.Round(anchor.Dp, 2).ToString
                    cell0(4, i + 2) = Math.Round(anchor.Tp, 2).ToString
                    ' A tapered section overwrites the rounded thickness with the word Tapered, so
                    ' that column shows no number.
                    If anchor.SectionType = eSectionType.Tap Then
                        cell0(4, i + 2) = "Tapered"
                    End If
                    cell0(5, i + 2) = Math.Round(anchor.A, 2).ToString
                    cell0(6, i + 2) = Math.Round(anchor.I, 2).ToString
                    cell0(7, i + 2) = Math.Round(anchor.Sxx, 2).ToString
                    cell0(8, i + 2) = Math.Round(anchor.Zxx, 1).ToString
                    cell0(9, i + 2) = Math.Round(anchor.J, 1).ToString
                    cell0(10, i + 2) = Math.Round(anchor.r, 2).ToString
                    cell0(11, i + 2) = Math.Round(anchor.Ty, 2).ToString
                    cell0(12, i + 2) = Math.Round(anchor.Tplastic, 2).ToString
                    cell0(13, i + 2) = Math.Round(anchor.Qshaft, 1).ToString
                    cell0(14, i + 2) = Math.Round(anchor.QuT, 1).ToString
                    ' With a mechanical connection, the end-capacity cell shows the smaller of QuT
                    ' and QyMechanical. For example, QuT 120.44 and QyMechanical 95.27 give 95.3.
                    If anchor.HasMechanicalConnection Then
                        cell0(14, i + 2) = Math.Round(Math.Min(anchor.QuT, anchor.QyMechanical), 1).ToString
                    End If
                    ' Nhelix goes through CDec so that the Decimal overload of Math.Round is used.
                    cell0(15, i + 2) = Math.Round(CDec(anchor.Nhelix), 1).ToString
                Next
                _doc.addTable(0, "헬리컬 파일 제원", W1, cell0, DevExpress.XtraPrinting.BorderSide.All, TableFont, 2, True)
                ' The plate tables below have five columns, so W1 is replaced with five widths of
                ' 290.
                W1 = New Integer() {290, 290, 290, 290, 290}
                Dim hts As Integer
                For i = 0 To psize

                    ' When the plates differ, there is one row per entry of MyPlates. When they
                    ' are identical, a single row taken from MyPlates(0) stands for all Nhelix
                    ' plates.
                    If anchor.UseDifferentPlates Then

                        _doc.addLine(0, "[" & anchor.Name & "]블록상세", BodyFont)
                        hts = anchor.MyPlates.GetUpperBound(0)
                    Else
                        'all plates are the same...
                        hts = 0
                        _doc.addLine(0, "[" & anchor.Name & "]개발블록[" & anchor.Nhelix & "개]간격", BodyFont)
                    End If
                    ' cell1 has 5 columns and hts + 3 rows. For example, three different plates
                    ' give hts = 2 and data rows 2 to 4.
                    Dim cell1(4, 2 + hts) As String
                    cell1(0, 0) = "블록번호"
                    cell1(1, 0) = "외경"
                    cell1(2, 0) = "배치"
                    cell1(3, 0) = "앞면적"
                    cell1(4, 0) = "총설치비"
                    cell1(0, 1) = "개수"
                    cell1(1, 1) = "D[" & CountryLookup.GeneralInfo.Finish & "]"
                    cell1(2, 1) = "S[" & CountryLookup.GeneralInfo.Panel & "]"
                    cell1(3, 1) = "Ahelix[" & CountryLookup.GeneralInfo.Panel & "c" & "]"
                    cell1(4, 1) = "Qs[" & CountryLookup.GeneralInfo.Material & "]"
                    For j = 0 To hts
                        ' Plate numbers are 1-based, so plate j = 0 is listed as 1.
                        cell1(0, j + 2) = j + 1
                        cell1(1, j + 2) = Math.Round(anchor.MyPlates(j).Dh, 2).ToString
                        cell1(2, j + 2) = Math.Round(anchor.MyPlates(j).S, 2).ToString
                        cell1(3, j + 2) = Math.Round(anchor.MyPlates(j).AhelixEffective, 3).ToString
                        cell1(4, j + 2) = Math.Round(anchor.MyPlates(j).Qs, 1).ToString
                    Next
                    _doc.addTable(0, W1, cell1, DevExpress.XtraPrinting.BorderSide.All, TableFont, 2, True)
                    _doc.addLine(0, "자유장 설명", BodyFont)
                    _doc.addLine(0, "프로젝트명:" & anchor.MAN, BodyFont)
                    _doc.addLines(0, "설명:", BodyFont)
                    _doc.addLines(0, "En. Tensile strength[Ty]:" & Math.Round(anchor.Ty, 3) & "[" & CountryLookup.GeneralInfo.Packaging, BodyFont)
                    _doc.addLines(0, "Nhelix design strength[Qult]:" & Math.Round(anchor.kT, 3) & "[" & CountryLookup.GeneralInfo.Material, BodyFont)

                Next
                ' Without an external RC section, the concrete part is skipped entirely. Passing
                ' False makes ConcSectionRep list steel beams as text lines rather than as a
                ' table. The envelope picture follows only when DetailedSection exists.
                If anchor.HasExternalRC Then
                    _doc.addLine(0, "콘크리트", BodyFont)
                    _doc.addSubreport(0, ConcSectionRep(anchor.RC, False, Nothing))
                    If anchor.DetailedSection IsNot Nothing Then
                        AddDetaileSectionEnvelopeToReport(_doc, anchor.DetailedSection, "Derived SLC from Tensile Capacity")
                    End If
                End If


                _doc.addLines(0, TextBlocks.getBlock("HELICALS", "ANALYSIS"), BodyFont)

                If anchor.HasFins Then

                    _doc.addText(0, "핀 설치간격:" & Math.Round(anchor.MyFin.Offset, 3) & CountryLookup.Project3D.GeneralInfo.Panel, BodyFont)
                    _doc.addText(0, "핀 설치각도:" & Math.Round(anchor.MyFin.THETA_DEG, 3) & "[도]", BodyFont)

                    ' The fin configuration is looked up in the project list by the fin's
                    ' ConfigTag. A negative index means no match, and a notice line is written
                    ' instead of the subreport.
                    Dim fin_conf_index As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                    If fin_conf_index >= 0 Then
                        Dim fin_cofg As PileFinModule.PileFinConfiguration = CountryLookup.Project3D.PileFinConfigs(fin_conf_index)


                        ' GenerateFinConfgig receives the project GeneralInfo as its ProjectInfo2,
                        ' so its rounding digits and unit text come from the project.
                        _doc.addSubreport(0, GenerateFinConfgig(fin_cofg, CountryLookup.Project3D.GeneralInfo))

                    Else
                        _doc.addText(0, "[해당하는 핀제원이 없습니다.]", BodyFont)
                    End If

                End If

                Return _doc.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ' Helical_Anchor.SectionType codes: the three that Helical_Anchor names, then Tap (tapered),
        ' which no file numbers: it takes the next number, in the order the callers use it.
        Private Enum eSectionType
            Pipe = MOD_Helical.Helical_Anchor.SectionType_PIPE
            SolidSquare = MOD_Helical.Helical_Anchor.SectionType_SS
            HollowSquare = MOD_Helical.Helical_Anchor.SectionType_HollowSquare
            Tap
        End Enum

    End Class

End Module
