' Builds DevExpress XtraReport sections for printing: a helical anchor's shaft, plate and torque
' data; a concrete section with its drawing, strengths, steel members and reinforcement; and one
' sketch for each reported stage of a design section. Each function creates its own
' XtraReportBuilder and appends spaces, lines, tables, images and nested subreports in the order
' they should print. It then returns the builder's report, or Nothing if anything in between
' throws. Helicals nests the ConcSectionRep report when the anchor has an external concrete
' header. stageSketches temporarily overwrites shared display flags around each stage drawing and
' then writes the saved values back.
Option Strict Off
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting.Preview
Imports DevExpress.XtraReports.UI
Imports HelixPile.Reports.SubReport

Partial Module Reports
    Partial Public Class SubReport

        ''' <summary>
        ''' Reports on a single Helical_Anchor in this order: a shaft property table, then a plate
        ''' table with torque lines, an optional concrete header subreport and M-N envelope, a
        ''' legend block, and fin details when the anchor has fins.
        ''' </summary>
        Public Shared Function Helicals(ByVal H As Helical_Anchor) As XtraReport
            'http://www.devexpress.com/Support/Center/Example/Details/E201#tab-cs
            Dim My_XtraReportBuilder As New XtraReportBuilder

            Try
                ' i is never changed, so each For S loop below runs once with S = 0, and the first
                ' table gets exactly one data row.
                Dim i As Integer = 0
                Dim S As Integer = 0

                My_XtraReportBuilder.addSpace(4)

                Dim widths() As Integer
                Dim tbl(,) As String
                Dim MyPlateUpper As Integer
                Dim k As Integer

                Dim XX As Integer = 263
                lstr(XX)
                XX = 264
                lstr(XX)


                '-----------------------
                '1. Cylinder data 
                '-----------------------
                widths = {100, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}
                ' The first index is the column and the second is the row, giving 16 columns to
                ' match the 16 entries in widths. Row 0 holds headers, row 1 holds units and rows
                ' 2 to i + 2 hold data, so with i = 0 the table is 16 x 3.
                ReDim tbl(15, i + 2)
                tbl(0, 0) = "Section"
                tbl(1, 0) = "Fy"
                tbl(2, 0) = "Fu"
                tbl(3, 0) = "Dp"
                tbl(4, 0) = "tP"
                tbl(5, 0) = "Ap"
                tbl(6, 0) = "I"
                tbl(7, 0) = "Sxx"
                tbl(8, 0) = "Zxx"
                tbl(9, 0) = "J"
                tbl(10, 0) = "rx"
                tbl(11, 0) = "Tel"
                tbl(12, 0) = "Tpl"
                tbl(13, 0) = "Qy"
                tbl(14, 0) = "Qult"
                tbl(15, 0) = "Number"

                tbl(0, 1) = "Name"
                ' Units come from GeneralInfo, and related columns share a unit: Fy/Fu, Dp/tP/rx,
                ' I/J, Sxx/Zxx, Tel/Tpl and Qy/Qult. The last column has no unit and shows the
                ' word Helix instead.
                tbl(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                tbl(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                tbl(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                tbl(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                tbl(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitA & ")"
                tbl(6, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitI & ")"
                tbl(7, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitSxx & ")"
                tbl(8, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitSxx & ")"
                tbl(9, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitI & ")"
                tbl(10, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                tbl(11, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                tbl(12, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                tbl(13, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                tbl(14, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                tbl(15, 1) = "Helix"

                ' Each value is rounded before ToString. Most columns keep 2 decimals, while Zxx,
                ' J, Qy, Qult and Number keep 1.
                For S = 0 To i
                    tbl(0, S + 2) = H.Name
                    tbl(1, S + 2) = Math.Round(H.Fy, 2).ToString
                    tbl(2, S + 2) = Math.Round(H.Fu, 2).ToString

                    tbl(3, S + 2) = Math.Round(H.Dp, 2).ToString
                    tbl(4, S + 2) = Math.Round(H.Tp, 2).ToString
                    ' The thickness cell is filled first and then replaced with "N/A" when
                    ' SectionType is 1.
                    If (H.SectionType = 1) Then tbl(4, S + 2) = "N/A"
                    tbl(5, S + 2) = Math.Round(H.A, 2).ToString
                    tbl(6, S + 2) = Math.Round(H.I, 2).ToString
                    tbl(7, S + 2) = Math.Round(H.Sxx, 2).ToString
                    tbl(8, S + 2) = Math.Round(H.Zxx, 1).ToString

                    tbl(9, S + 2) = Math.Round(H.J, 1).ToString
                    tbl(10, S + 2) = Math.Round(H.r, 2).ToString

                    tbl(11, S + 2) = Math.Round(H.Ty, 2).ToString
                    tbl(12, S + 2) = Math.Round(H.Tplastic, 2).ToString

                    tbl(13, S + 2) = Math.Round(H.Qshaft, 1).ToString
                    tbl(14, S + 2) = Math.Round(H.QuT, 1).ToString
                    ' With a mechanical connection, Qult shows the smaller of QuT and
                    ' QyMechanical. For example, QuT = 120.04 and QyMechanical = 95.36 print as
                    ' 95.4.
                    If (H.HasMechanicalConnection) Then
                        tbl(14, S + 2) = Math.Round(Math.Min(H.QuT, H.QyMechanical), 1).ToString
                    End If
                    ' Nhelix is rounded to one decimal here, but the same-size plate sentence
                    ' below prints it unrounded.
                    tbl(15, S + 2) = Math.Round(H.Nhelix, 1).ToString
                Next
                With My_XtraReportBuilder
                    ' Only this table is given a caption; the plate tables below use the overload
                    ' without one.
                    .addTable(0, "Helical anchor section data", widths, tbl, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                End With

                ' Five equal widths, one per plate column, reused for every plate table.
                widths = {60, 60, 60, 60, 60}


                For S = 0 To i
                    ' With different plates, every element of MyPlates becomes a row. Otherwise
                    ' only MyPlates(0) is listed, as the single size used by all Nhelix plates, so
                    ' MyPlates must hold at least one element in both cases.
                    If (H.UseDifferentPlates = True) Then
                        '---------------------
                        'use different plates
                        '---------------------
                        My_XtraReportBuilder.addLine(0, "Helical anchor: " & H.Name & ", uses different plate sizes.", SECTION_TEXT_FONT)
                        ' Example: 3 plates give an upper bound of 2, so the table is ReDim'd to
                        ' tbl(4, 4), with data rows 2 to 4.
                        MyPlateUpper = H.MyPlates.GetUpperBound(0)
                    Else
                        '---------------------
                        'same sized plates
                        '---------------------
                        MyPlateUpper = 0
                        My_XtraReportBuilder.addLine(0, "Helical anchor: " & H.Name & ", uses " & H.Nhelix & "  same sized plate.", SECTION_TEXT_FONT)
                    End If


                    ' Same layout as the first table: row 0 holds headers, row 1 holds units, and
                    ' one row is added for each plate from row 2 on.
                    ReDim tbl(4, 2 + MyPlateUpper)

                    tbl(0, 0) = "Plate"
                    tbl(1, 0) = "Dhel"
                    tbl(2, 0) = "Shel"
                    tbl(3, 0) = "Ahel"
                    tbl(4, 0) = "Qhel"

                    tbl(0, 1) = "Number"
                    tbl(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                    tbl(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitL & ")"
                    tbl(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitL & "2)"
                    tbl(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"


                    For k = 0 To MyPlateUpper
                        ' Plate numbers are 1-based. Storing the Integer k + 1 in a String array
                        ' works because Option Strict is Off, which allows the implicit
                        ' conversion.
                        tbl(0, k + 2) = k + 1
                        tbl(1, k + 2) = Math.Round(H.MyPlates(k).Dh, 2).ToString
                        tbl(2, k + 2) = Math.Round(H.MyPlates(k).S, 2).ToString
                        ' Effective helix area keeps 3 decimals, one more than the other plate
                        ' columns.
                        tbl(3, k + 2) = Math.Round(H.MyPlates(k).AhelixEffective, 3).ToString
                        tbl(4, k + 2) = Math.Round(H.MyPlates(k).Qs, 1).ToString
                    Next
                    With My_XtraReportBuilder
                        .addTable(0, widths, tbl, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                    End With
                    '-----------------------
                    'Check Kt factor
                    My_XtraReportBuilder.addLine(0, " ", SECTION_TEXT_FONT)
                    ' After each plate table come a blank line, the manufacturer, the torque
                    ' rating (the same Ty shown as Tel in the first table) and kT. kT is printed
                    ' as its value followed by "/" and the force unit.
                    My_XtraReportBuilder.addLine(0, "Manufacturer: " & H.MAN, SECTION_TEXT_FONT)
                    My_XtraReportBuilder.addLines(0, "Torque rating method parameters for helical anchor.", SECTION_TEXT_FONT)
                    My_XtraReportBuilder.addLines(0, "Torque rating (by Manufacturer) Tel= " & Math.Round(H.Ty, 3) & " " & MOD_3D_Project.GeneralInfo.UnitM, SECTION_TEXT_FONT)
                    My_XtraReportBuilder.addLines(0, "Torque installation factor kT = " & Math.Round(H.kT, 3) & "/" & MOD_3D_Project.GeneralInfo.UnitF, SECTION_TEXT_FONT)
                Next 'S


                Dim PP As XtraReport


                '-----------------------------
                'Concrete section
                '-----------------------------
                If H.HasExternalRC = True Then
                    My_XtraReportBuilder.addLine(0, "Helical section has external concrete pile header", SECTION_TEXT_FONT)

                    ' IsExtended:=False makes the concrete report list steel members as text
                    ' rather than a table. MyDES:=Nothing means no extra description lines are
                    ' added under the section title.
                    My_XtraReportBuilder.addSubreport(0, ConcSectionRep(H.RC, IsExtended:=False, MyDES:=Nothing))

                    If (H.DetailedSection IsNot Nothing) Then
                        ' The M-N envelope is added only when a detailed section exists, and it
                        ' goes after the concrete subreport.
                        AddDetaileSectionEnvelopeToReport(My_XtraReportBuilder, H.DetailedSection, "Extrernal Helical RC M-N ultimate envelope (without FS)")
                    End If
                End If

                '-----------------------------
                'Notes
                '-----------------------------
                My_XtraReportBuilder.addLines(0, ReportContent.getBlock("Helical", "legend"), SECTION_TEXT_FONT)

                ' Fin start depth and orientation are printed first. The configuration is then
                ' found by its tag in the project's PileFinConfigs, and a negative index is
                ' treated as no match.
                If H.HasFins Then
                    Dim MyFinArangementList As New List(Of PileFinModule.PileFinArrangement) From {}
                    ' The length unit is appended directly after the rounded value, with no
                    ' separating space.
                    My_XtraReportBuilder.addText(0, "Fins start at depth = " & Math.Round(H.MyFin.Offset, 3) & MOD_3D_Project.Project3D.GeneralInfo.UnitL, SECTION_TEXT_FONT)
                    My_XtraReportBuilder.addText(0, "Start orientation from x = " & Math.Round(H.MyFin.THETA_DEG, 3) & " deg", SECTION_TEXT_FONT)

                    Dim Indx As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                    If (Indx >= 0) Then
                        Dim MyFinConf As PileFinModule.PileFinConfiguration = MOD_3D_Project.Project3D.PileFinConfigs(Indx)
                        My_XtraReportBuilder.addSubreport(0, GenerateFinConfgig(MyFinConf, MOD_3D_Project.Project3D.GeneralInfo))

                    Else
                        My_XtraReportBuilder.addText(0, "Fin configuration not found", SECTION_TEXT_FONT)
                    End If
                End If


                ' The report is assigned only after every step above has succeeded; any exception
                ' instead leads to Return Nothing.
                Helicals = My_XtraReportBuilder.getReport

            Catch ex As Exception
                'the problem with plot in XtraReport:
                'http://www.devexpress.com/Support/Center/p/A2096.aspx#5020

                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds a concrete section report in this order: a title with optional extra description
        ''' lines, a drawing, a shape description, material strengths, steel member information and
        ''' a rebar table. IsExtended chooses between a steel-section table (True) and plain text
        ''' lists (False). MyDES is only read.
        ''' </summary>
        Public Shared Function ConcSectionRep(ByVal C As ConcreteSection, ByVal IsExtended As Boolean _
                                              , ByRef MyDES As List(Of String)) As XtraReport
            Dim My_XtraReportBuilder As New XtraReportBuilder
            Try

                My_XtraReportBuilder.addSpace(4)

                Dim SECTION_TEXT As String

                Dim XX As Integer = 263
                lstr(XX)
                XX = 264
                lstr(XX)

                ' MyDS is filled from C by SetFromConcreteSection and then drives both the drawing
                ' and the rebar table, so it must be set before Draw and GenerateRebarTable are
                ' called.
                Dim MyDS As New SectionAnalysis.SectionState

                '--------------------------------
                ' 1.0 section dimensions
                '--------------------------------
                With My_XtraReportBuilder
                    .addLine(0, "Section data: " & C.Name, SECTION_TITLE_FONT)
                    ' A null or empty MyDES adds nothing below the title.
                    If (MyDES IsNot Nothing AndAlso MyDES.Count > 0) Then
                        For I As Integer = 0 To (MyDES.Count - 1)
                            .addLine(0, MyDES(I), SECTION_TEXT_FONT)
                        Next
                    End If
                End With


                '--------------------------------
                ' 2.0 draw section
                '--------------------------------
                MyDS.SetFromConcreteSection(C, 0.0R, True, False, True, 0, C.IsEnabled, 1, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
                With My_XtraReportBuilder



                    ' The drawing area is 700 wide by 350 high. SetDrawScale computes a scale that
                    ' fits the section into this area, and Draw then uses that scale with the
                    ' origin at 0,0.
                    Dim hDraw As Integer = 350
                    Dim wDraw As Integer = 700
                    Dim MyBmp As New Bitmap(wDraw, hDraw)
                    Dim g As Graphics = Graphics.FromImage(MyBmp)

                    Dim myInfo As New ProjectInfoHelper.ProjectInfo2
                    Dim sc As Double = MyDS.SetDrawScale(0, 0, hDraw, wDraw, myInfo)
                    MyDS.Draw(g, False, True, sc, 0, 0, myInfo, MyDS.Outline, 0, False, True)
                    .addImage(0, MyBmp)
                    ' The shape description line is skipped when it comes back empty.
                    SECTION_TEXT = C.ReturnQuickDescribeShape
                    If (SECTION_TEXT <> "") Then
                        .addLine(0, SECTION_TEXT, SECTION_TEXT_FONT)
                    End If

                    ' For every section Type except 9, concrete and rebar strengths are printed,
                    ' rounded to GeneralInfo.RoundF decimals.
                    If (C.Type <> 9) Then
                        SECTION_TEXT = "Concrete strength f'c= " & Math.Round(C.ConcreteStrength, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitFy
                        .addLine(0, SECTION_TEXT, SECTION_TEXT_FONT)

                        SECTION_TEXT = "Reinforcement strength f'yr= " & Math.Round(C.SteelYieldStrength, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitFy
                        .addLine(0, SECTION_TEXT, SECTION_TEXT_FONT)
                    End If

                    Dim ScetionTextList As New List(Of String)
                    ' In the text form, external and internal member descriptions are printed
                    ' under separate headings, and each heading appears only when its list is
                    ' non-empty.
                    If (C.HasSteelBeams = True) Then
                        ScetionTextList = C.ReturnExtShapeDescribe
                        If (IsExtended = False) Then
                            If (ScetionTextList.Count > 0) Then
                                SECTION_TEXT = "External steel sections"
                                .addLine(0, SECTION_TEXT, SECTION_TEXT_FONT)
                                For ii As Integer = 0 To (ScetionTextList.Count - 1)
                                    .addLine(0, ScetionTextList(ii), SECTION_TEXT_FONT)
                                Next
                            End If


                            ScetionTextList.Clear()
                            ScetionTextList = C.ReturnIntShapeDescribe
                            If (ScetionTextList.Count > 0) Then
                                SECTION_TEXT = "Internal steel sections"
                                .addLine(0, SECTION_TEXT, SECTION_TEXT_FONT)
                                For ii As Integer = 0 To (ScetionTextList.Count - 1)
                                    .addLine(0, ScetionTextList(ii), SECTION_TEXT_FONT)
                                Next
                            End If
                        Else
                            ' MyBM and MyInt are parallel lists: entry ii of each describes the
                            ' same beam, labelled Internal or External from IsInterior.
                            Dim MyBM As New List(Of SteelBeamXml.SteelBeamSection)
                            Dim MyInt As New List(Of String)
                            If (C.SteelBeams.Count > 0) Then
                                For ii As Integer = 0 To (C.SteelBeams.Count - 1)
                                    MyBM.Add(C.SteelBeams(ii).SteelSection)
                                    If (C.SteelBeams(ii).IsInterior = True) Then
                                        MyInt.Add("Internal")
                                    Else
                                        MyInt.Add("External")
                                    End If
                                Next
                                Dim WRstr(,) As String
                                Dim WRwidths() As Integer
                                ' WRstr and WRwidths are declared without a size and are expected
                                ' to come back filled from GenerateSteelBeamTable before addTable
                                ' uses them.
                                GenerateSteelBeamTable(WRstr, WRwidths, MyBM, MyInt, MOD_3D_Project.Project3D.GeneralInfo)

                                .addTable(0, "Steel section data", WRwidths, WRstr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                            End If

                        End If

                    End If

                    '-------------------------------------
                    'draw cncrete table
                    '-------------------------------------

                End With

                Dim WRstr1(,) As String
                Dim WRwidths1() As Integer
                ' GenerateRebarTable fills WRstr1, and then one width of 120 is set for each
                ' column in its first dimension. For example, an upper bound of 4 gives five
                ' columns of 120 each.
                If (MyDS.Rebars Is Nothing = False) Then
                    If (MyDS.Rebars.Count >= 0) Then
                        MyDS.GenerateRebarTable(True, WRstr1, False)
                        ReDim WRwidths1(WRstr1.GetUpperBound(0))
                        ' On an array, Count returns its length, so the loop covers every column.
                        For ii As Integer = 0 To (WRwidths1.Count - 1)
                            WRwidths1(ii) = 120
                        Next

                        My_XtraReportBuilder.addTable(0, "Section reinforcement", WRwidths1, WRstr1, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                    End If
                End If


                ConcSectionRep = My_XtraReportBuilder.getReport


            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a title, an intro text block, and one sketch for each stage of design section
        ''' dsIndex whose IncludeInReport is set. dsIndex is only read.
        ''' </summary>
        Public Shared Function stageSketches(ByRef dsIndex As Integer) As XtraReport
            Dim My_XtraReportBuilder As New XtraReportBuilder
            Try
                'CALCULATION STAGES
                Dim mydesignSection As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections(dsIndex)
                ' Nstages is the last stage index. With no stages it is -1, the loop is skipped,
                ' and the report holds only the title and intro text.
                Dim Nstages As Integer = mydesignSection.Stages.Count - 1
                Dim fname As String = MyProjectFilename
                ' Names longer than 60 characters keep their first 5 characters, then "..", then
                ' their last 60 characters. For example, an 80-character path becomes 67
                ' characters.
                If fname.Length > 60 Then
                    fname = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(fname.Length - 60)
                End If

                ' The title label gets a 2-wide bottom border, which underlines it.
                Dim TitleLabel As XRLabel = My_XtraReportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageSketch", "title"), SECTION_TITLE_FONT)
                TitleLabel.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                TitleLabel.BorderWidth = 2
                My_XtraReportBuilder.addSpace(5)
                My_XtraReportBuilder.addLines(0, ReportContent.getBlock("StageSketch", "text"), SECTION_TEXT_FONT)
                Dim Si As Integer

                For Si = 0 To Nstages

                    If mydesignSection.Stages(Si).IncludeInReport Then

                        Dim bmpTmp As Bitmap
                        Dim gTmp As Graphics
                        ' Each stage gets its own 622 x 745 bitmap, cleared to white before
                        ' drawing.
                        bmpTmp = New Bitmap(622, 745)
                        gTmp = Graphics.FromImage(bmpTmp)
                        gTmp.Clear(Color.White)


                        ' Saves the current values of the shared display flags so they can be
                        ' written back once the stage is drawn.
                        Dim Show_Soil_CF_Old = Show_Soil_CF
                        Dim Show_XY_Old As Boolean = Show_XY
                        Dim Show_MinMax_Old As Boolean = Show_MinMax
                        Dim Show_Envelopes_Old As Boolean = Show_Envelopes
                        Dim Show_AnalysisSummary_Old As Boolean = Show_AnalysisSummary
                        Dim Show_Dimensions_Old As Boolean = Show_Dimensions
                        Dim Show_ToeFS_Old As Boolean = Show_ToeFS
                        Dim Show_Assumptions_Old As Boolean = Show_Assumptions
                        Dim Show_WaterElevations_Old As Boolean = Show_WaterElevations
                        Dim Show_GlobalEnvelopes_Old As Boolean = Show_GlobalEnvelopes
                        Dim Show_Ratio_Combined_Old As Boolean = Show_Ratio_Combined
                        Dim Show_Ratio_Moment_Old As Boolean = Show_Ratio_Moment
                        Dim Show_Ratio_Shear_Old As Boolean = Show_Ratio_Shear
                        Dim Auto_SoilKP_Old As Boolean = Auto_SoilKP
                        Dim Auto_SoilKP_Caquot_Old As Boolean = Auto_SoilKP_Caquot
                        Dim Show_InfoOnSide_Old As Boolean = Show_InfoOnSide
                        Dim Show_InfoOnSideInPrint_Old As Boolean = Show_InfoOnSideInPrint
                        Dim Show_WallRatiosAsDiagrams_Old As Boolean = Show_WallRatiosAsDiagrams
                        Dim ShowAxes_Old As Boolean = ModMain.ShowAxes
                        Dim ShowGrid_Old As Boolean = ShowGrid
                        Dim Show_ResultControling_Old As Boolean = Show_ResultControling
                        Dim Show_ResultCylinder_Old As Boolean = Show_ResultCylinder
                        Dim Show_ResultPlates_Old As Boolean = Show_ResultPlates
                        Dim Show_ResultTension_Old As Boolean = Show_ResultTension

                        ' For the sketch, only min/max values and dimensions stay on. Side info,
                        ' envelopes, ratios, water levels, axes, grid and automatic Kp are
                        ' switched off.
                        Show_XY = False
                        Show_MinMax = True
                        Show_Envelopes = False
                        Show_AnalysisSummary = False
                        Show_Dimensions = True
                        Show_ToeFS = False
                        Show_Assumptions = False
                        Show_WaterElevations = False
                        Show_GlobalEnvelopes = False
                        Show_Ratio_Combined = False
                        Show_Ratio_Moment = False
                        Show_Ratio_Shear = False
                        Auto_SoilKP = False
                        Auto_SoilKP_Caquot = False
                        Show_InfoOnSide = False
                        Show_InfoOnSideInPrint = False
                        Show_WallRatiosAsDiagrams = False
                        ModMain.ShowAxes = False
                        ShowGrid = False


                        Const xLeft = 560
                        Const XRight = 775
                        ' Draws the stage into gTmp, offset from XoGen and ZoGen. The
                        ' Show_InfoOnSide argument already carries the False value set just above.
                        MOD_DesignSection.UpdateExcavationStages(mydesignSection, gTmp, xLeft, XRight, mydesignSection.Stages(Si), mydesignSection.Geometry, mydesignSection.GroundProfile, Si,
                                           XoGen - 30, ZoGen - 50, Show_InfoOnSide, False, True, DrawMyResults, dsIndex, False, False, 0, 0)
                        ' The flags are restored right after drawing, so later code sees its
                        ' earlier settings again. This runs only if drawing returns normally; an
                        ' exception goes to the Catch with the sketch values still set.
                        Show_XY = Show_XY_Old
                        Show_MinMax = Show_MinMax_Old
                        Show_Envelopes = Show_Envelopes_Old
                        Show_AnalysisSummary = Show_AnalysisSummary_Old
                        Show_Dimensions = Show_Dimensions_Old
                        Show_ToeFS = Show_ToeFS_Old
                        Show_Assumptions = Show_Assumptions_Old
                        Show_WaterElevations = Show_WaterElevations_Old
                        Show_GlobalEnvelopes = Show_GlobalEnvelopes_Old
                        Show_Ratio_Combined = Show_Ratio_Combined_Old
                        Show_Ratio_Moment = Show_Ratio_Moment_Old
                        Show_Ratio_Shear = Show_Ratio_Shear_Old
                        Auto_SoilKP = Auto_SoilKP_Old
                        Auto_SoilKP_Caquot = Auto_SoilKP_Caquot_Old
                        Show_InfoOnSide = Show_InfoOnSide_Old
                        Show_InfoOnSideInPrint = Show_InfoOnSideInPrint_Old
                        Show_WallRatiosAsDiagrams = Show_WallRatiosAsDiagrams_Old
                        ModMain.ShowAxes = ShowAxes_Old
                        ShowGrid = ShowGrid_Old

                        ' When enabled, the sketch is wrapped in an info rectangle showing the
                        ' design section index and stage name, engineer, company, shortened file
                        ' name, today's date and a logo. The stage name is read from
                        ' CountryLookup.DesignSections.
                        If useInfoRectInSketches Then
                            Dim infoDesc = "DS: " & dsIndex & ", " & CountryLookup.DesignSections(dsIndex).Stages(Si).Name
                            My_XtraReportBuilder.addImage(0, Utils.insertInfoRectangle(bmpTmp, infoDesc, MOD_3D_Project.Project3D.GeneralInfo.Engineer, MOD_3D_Project.Project3D.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion,
                                                                       fname, DateTime.Now.ToShortDateString, ReportContent.getImage("StageSketch", "logo")))
                        Else
                            My_XtraReportBuilder.addImage(0, bmpTmp)
                        End If
                        ' The gap after each sketch uses SECTION_TITLE_LEFT as its size.
                        My_XtraReportBuilder.addSpace(SECTION_TITLE_LEFT)

                        ' These four result flags are not set in this function before drawing, so
                        ' writing back the saved values undoes any change made to them during
                        ' drawing.
                        Show_ResultControling = Show_ResultControling_Old
                        Show_ResultCylinder = Show_ResultCylinder_Old
                        Show_ResultPlates = Show_ResultPlates_Old
                        Show_ResultTension = Show_ResultTension_Old

                    End If

                Next

                ' Returns the builder's report only if every stage was drawn without an exception.
                stageSketches = My_XtraReportBuilder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


    End Class

End Module
