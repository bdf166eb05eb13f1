' Builds DevExpress report pieces that describe pile cross-sections: a table of the helical anchor
' sections in use, with a plate table and torque rating for each; per-segment concrete section
' data for non-helical piles, with an optional interaction diagram and fin tables; fin
' configuration summaries; and a rendered axial-load/moment graph. Each function fills an
' XtraReportBuilder with lines, tables, images or subreports and then takes the finished
' XtraReport from getReport. Data is read from the shared ModMain.HelicalAnchors and
' ModMain.NonHelicalSections arrays, with unit labels from MOD_3D_Project.GeneralInfo(). Helicals
' and GenerateFinConfgig return Nothing on any exception.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports Word = Microsoft.Office.Interop.Word
Imports SAP2000v1

Partial Module Reports
    Partial Public Class SubReport

        Public Shared Function Helicals() As XtraReport
            Dim REP1 As New XtraReportBuilder()
            Try
                Dim nHel As Integer = ModMain.HelicalAnchors.GetUpperBound(0)
                Dim usedAnchors() As Integer
                ' UsedHelicals fills usedAnchors with the indexes of anchors referenced by the
                ' design sections; a False result is turned into an exception so the Catch below
                ' returns Nothing instead of a partial report.
                If Not ModMain.HelicalAnchors(0).UsedHelicals(MOD_3D_Project.DesignSections(), usedAnchors) Then Throw New Exception
                With REP1.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Helical", "title"), SECTION_TITLE_FONT)
                    .Borders = DevExpress.XtraPrinting.BorderSide.Bottom : .BorderWidth = 2
                End With
                Call REP1.addSpace(4)
                Call REP1.addLines(0, ReportContent.getBlock("Helical", "text"), SECTION_TEXT_FONT)
                nHel = usedAnchors.GetUpperBound(0) 'Number of used diferent anchors
                lstr(263) : lstr(264)
                ' TABLE is indexed (column, row) to match Widths: row 0 holds symbols, row 1 holds
                ' units, and row i + 2 holds used anchor i, so 3 used anchors need rows 0 to 4,
                ' which is nHel + 2 = 4.
                Dim Widths(15) As Integer, TABLE(15, nHel + 2) As String, i As Integer, j As Integer
                Widths(0) = 100
                Widths(1) = 40 : Widths(2) = 40 : Widths(3) = 40 : Widths(4) = 40 : Widths(5) = 40
                Widths(6) = 40 : Widths(7) = 40 : Widths(8) = 40 : Widths(9) = 40 : Widths(10) = 40
                Widths(11) = 40 : Widths(12) = 40 : Widths(13) = 40 : Widths(14) = 40 : Widths(15) = 40
                TABLE(0, 0) = "Section"
                TABLE(1, 0) = "Fy" : TABLE(2, 0) = "Fu" : TABLE(3, 0) = "Dp" : TABLE(4, 0) = "tP" : TABLE(5, 0) = "Ap" : TABLE(6, 0) = "I" : TABLE(7, 0) = "Sxx" : TABLE(8, 0) = "Zxx" : TABLE(9, 0) = "J" : TABLE(10, 0) = "rx" : TABLE(11, 0) = "Tel" : TABLE(12, 0) = "Tpl" : TABLE(13, 0) = "Qy" : TABLE(14, 0) = "Qult" : TABLE(15, 0) = "Number"
                TABLE(0, 1) = "Name"
                TABLE(1, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitFy & ")" : TABLE(2, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitFy & ")" : TABLE(3, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")" : TABLE(4, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")" : TABLE(5, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitA & ")" : TABLE(6, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitI & ")"
                TABLE(7, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitSxx & ")" : TABLE(8, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitSxx & ")" : TABLE(9, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitI & ")" : TABLE(10, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
                TABLE(11, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitM & ")" : TABLE(12, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitM & ")" : TABLE(13, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")" : TABLE(14, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
                TABLE(15, 1) = "Helix"
                For i = 0 To nHel
                    ' The first column shows the anchor's index in HelicalAnchors and its name, so
                    ' rows can be traced back to the array.
                    TABLE(0, i + 2) = CStr(usedAnchors(i)) & ": " & ModMain.HelicalAnchors(usedAnchors(i)).Name
                    TABLE(1, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Fy, 2).ToString
                    TABLE(2, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Fu, 2).ToString
                    TABLE(3, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Dp, 2).ToString
                    TABLE(4, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Tp, 2).ToString
                    ' Pipe sections overwrite the thickness value just written with N/A.
                    If ModMain.HelicalAnchors(usedAnchors(i)).SectionType = MOD_Helical.Helical_Anchor.SectionType_PIPE Then TABLE(4, i + 2) = "N/A"
                    TABLE(5, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).A, 2).ToString
                    TABLE(6, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).I, 2).ToString
                    TABLE(7, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Sxx, 2).ToString
                    TABLE(8, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Zxx, 1).ToString
                    TABLE(9, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).J, 1).ToString
                    TABLE(10, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).r, 2).ToString
                    TABLE(11, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Ty, 2).ToString
                    TABLE(12, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Tplastic, 2).ToString
                    TABLE(13, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Qshaft, 1).ToString
                    TABLE(14, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).QuT, 1).ToString
                    ' With a mechanical connection, the ultimate column shows the lower of the two
                    ' capacities; for example, QuT = 120 and QyMechanical = 95 give 95.0.
                    If ModMain.HelicalAnchors(usedAnchors(i)).HasMechanicalConnection Then
                        TABLE(14, i + 2) = Math.Round(Math.Min(ModMain.HelicalAnchors(usedAnchors(i)).QuT, ModMain.HelicalAnchors(usedAnchors(i)).QyMechanical), 1).ToString
                    End If
                    TABLE(15, i + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).Nhelix, 1).ToString
                Next
                Call REP1.addTable(0, Widths, TABLE, DevExpress.XtraPrinting.BorderSide.All Or DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right, TABLE_FONT, 2, True)
                Dim PlateNo As Integer
                ' Widths is replaced with 7 entries to match the 7-column plate tables built for
                ' each anchor below.
                Widths = New Integer() {60, 60, 60, 60, 60, 60, 60}
                For i = 0 To nHel
                    ' With different plates, every entry of MyPlates gets its own row. Otherwise
                    ' PlateNo = 0 and only MyPlates(0) is listed, because the Nhelix plates are
                    ' treated as identical.
                    If ModMain.HelicalAnchors(usedAnchors(i)).UseDifferentPlates Then
                        Call REP1.addLine(0, "Helical anchor: " & ModMain.HelicalAnchors(usedAnchors(i)).Name & ", uses different plate sizes.", SECTION_TEXT_FONT)
                        PlateNo = ModMain.HelicalAnchors(usedAnchors(i)).MyPlates.GetUpperBound(0)
                    Else
                        PlateNo = 0
                        Call REP1.addLine(0, "Helical anchor: " & ModMain.HelicalAnchors(usedAnchors(i)).Name & ", uses " & ModMain.HelicalAnchors(usedAnchors(i)).Nhelix & "  same sized plate.", SECTION_TEXT_FONT)
                    End If
                    ' ReDim discards the section table and resizes TABLE to 7 columns and PlateNo
                    ' + 3 rows: header, units, then one row per plate.
                    ReDim TABLE(6, PlateNo + 2)
                    TABLE(0, 0) = "Plate" : TABLE(1, 0) = "Dhel" : TABLE(2, 0) = "Shel" : TABLE(3, 0) = "Ahel" : TABLE(4, 0) = "Qhel" : TABLE(5, 0) = "B" : TABLE(6, 0) = "Bext"
                    TABLE(0, 1) = "Number"
                    TABLE(1, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitD + ")" : TABLE(2, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitL + ")" : TABLE(3, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitL + "2)" : TABLE(4, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitF + ")" : TABLE(5, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitD + ")" : TABLE(6, 1) = "(" + MOD_3D_Project.GeneralInfo().UnitD + ")"
                    For j = 0 To PlateNo
                        ' The integer plate number is stored into a String cell; Option Strict Off
                        ' allows this implicit conversion.
                        TABLE(0, j + 2) = j + 1
                        TABLE(2, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).S, 2).ToString
                        TABLE(3, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).AhelixEffective, 3).ToString
                        TABLE(4, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).Qs, 1).ToString
                        ' B and Bext default to "-", and the shape cases below overwrite only the
                        ' columns that apply.
                        TABLE(5, j + 2) = "-" : TABLE(6, j + 2) = "-"
                        ' Circular and square plates report only Dh; two-blade rectangular plates
                        ' report Dh and B; plain rectangular plates report no Dh and put B in both
                        ' the B and Bext columns.
                        Select Case ModMain.HelicalAnchors(usedAnchors(i)).PlateShape
                            Case MOD_Helical.Helical_Plate.SHAPE_CIRCULAR, MOD_Helical.Helical_Plate.SHAPE_SQUARE
                                TABLE(1, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).Dh, 2).ToString
                            Case MOD_Helical.Helical_Plate.SHAPE_RECT_TWOBLADE
                                TABLE(1, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).Dh, 2).ToString
                                TABLE(5, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).B, 2).ToString
                            Case MOD_Helical.Helical_Plate.SHAPE_RECT
                                TABLE(1, j + 2) = "-"
                                TABLE(5, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).B, 2).ToString
                                TABLE(6, j + 2) = Math.Round(ModMain.HelicalAnchors(usedAnchors(i)).MyPlates(j).B, 2).ToString
                        End Select
                    Next
                    Call REP1.addTable(0, Widths, TABLE, DevExpress.XtraPrinting.BorderSide.All Or DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right, TABLE_FONT, 2, True)
                    ' n is the index into HelicalAnchors, as opposed to i, which is the position
                    ' in usedAnchors.
                    Dim n As Integer = usedAnchors(i)
                    Call REP1.addLine(0, " ", SECTION_TEXT_FONT)
                    Call REP1.addLines(0, "Torque rating method parameters for helical anchor.", SECTION_TEXT_FONT)
                    Call REP1.addLines(0, "Torque rating (by Manufacturer) = " & Math.Round(ModMain.HelicalAnchors(n).TorqueRating, 3) & " " & MOD_3D_Project.GeneralInfo().UnitM, SECTION_TEXT_FONT)
                Next
                Call REP1.addLines(0, ReportContent.getBlock("Helical", "legend"), SECTION_TEXT_FONT)
                Helicals = REP1.getReport
            Catch ex As Exception
                Helicals = Nothing
            End Try
        End Function
        ''' <summary>
        ''' Helical piles go to the Helicals overload for their own anchor. Other piles get one
        ''' concrete subreport per segment in SP.Li, followed by a fin table when fins are present.
        ''' </summary>
        Public Shared Function PileSectionData(ByRef SP As Helical_Pile, ByRef IsExtended As Boolean) As XtraReport
            If SP.IsHelical Then : Return Helicals(ModMain.HelicalAnchors(SP.Index))
            Else
                Dim REP1 As New XtraReportBuilder
                Dim i As Integer
                For i = 0 To SP.Li.Count - 1
                    ' The ConcreteSection created here is replaced at once by the section built
                    ' from the segment's NonHelicalIndex entry.
                    Dim csec As New ConcreteSection(1), j As Integer = SP.Li(i).NonHelicalIndex
                    csec = ModMain.NonHelicalSections(j).getConcreteSection
                    Dim printLine As New List(Of String), repI As New XtraReport
                    printLine.Add("Section: " & i + 1 & ", Segment Length DL= " & Math.Round(SP.Li(i).dL, 3) & MOD_3D_Project.GeneralInfo().UnitL)
                    ' The Li to Lf range is printed only when the pile has more than one segment,
                    ' since a single segment spans the whole length.
                    If SP.Li.Count > 1 Then printLine.Add("Starting from top at Li= " & Math.Round(SP.Li(i).Li, 3) & MOD_3D_Project.GeneralInfo().UnitL & " to Lf= " & Math.Round(SP.Li(i).Lf, 3) & MOD_3D_Project.GeneralInfo().UnitL)
                    repI = ConcSectionRep(csec, IsExtended, printLine)
                    Call REP1.addSubreport(0, repI)
                    ' Drilled and driven concrete piles skip the interaction diagram. For all
                    ' other section types, an error while building the detailed section or graph
                    ' is swallowed, so the segment's subreport still stays in the report.
                    If Not (ModMain.NonHelicalSections(j).SectionType = ModMain.NonHelicalAnchorSectionType.ConcreteDrilledPile Or ModMain.NonHelicalSections(j).SectionType = ModMain.NonHelicalAnchorSectionType.ConcreteDrivenPile) Then
                        Dim CDET As SectionAnalysis.SectionState
                        Try
                            CDET = New SectionAnalysis.SectionState : CDET = ModMain.NonHelicalSections(j).getDetailedSection
                            SubReport.AddDetaileSectionEnvelopeToReport(REP1, CDET)
                        Catch ex As Exception
                        End Try
                    End If
                Next
                ' Fins are reported only for the PILE general type, and only when at least one fin
                ' exists.
                If SP.GeneralType = Helical_Pile.GeneralType_PILE AndAlso SP.MyFins.Count > 0 Then
                    Dim tableFin(,) As String = PileFinModule.PileFinArrangement.GenerateTable(SP.MyFins, MOD_3D_Project.Project3D.GeneralInfo)
                    If (tableFin Is Nothing) = False Then
                        Dim widths(tableFin.GetUpperBound(0)) As Integer
                        ' Every fin table column gets the same width of 80, with one entry per
                        ' column of the generated table.
                        ArraySetVal(widths, 80)
                        Call REP1.addTable(0, widths, tableFin, DevExpress.XtraPrinting.BorderSide.All Or DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right, MyFontMedium, 1, True)
                        ' Each configuration returned by GenerateListOfUsedConfigs gets its own
                        ' subreport after the arrangement table.
                        Dim Flist As List(Of PileFinModule.PileFinConfiguration) = PileFinModule.PileFinArrangement.GenerateListOfUsedConfigs(SP.MyFins)
                        If (Flist Is Nothing) = False AndAlso Flist.Count > 0 Then
                            For Each configFin As PileFinModule.PileFinConfiguration In Flist
                                Call REP1.addSubreport(0, GenerateFinConfgig(configFin, MOD_3D_Project.Project3D.GeneralInfo))
                            Next
                        End If
                    End If
                End If
                Return REP1.getReport
            End If
        End Function
        ''' <summary>
        ''' Describes a single fin configuration: its name, thickness and plate count, then either
        ''' the rectangular depth and length or a user profile table. Lengths are rounded to
        ''' MyI.RoundDX digits. Returns Nothing if any step throws.
        ''' </summary>
        Public Shared Function GenerateFinConfgig(ByRef o As PileFinModule.PileFinConfiguration, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As XtraReport
            Dim REP1 As New XtraReportBuilder
            Try
                Call REP1.addText(0, "Fin configuration name: " & o.NAME, SECTION_TEXT_FONT)
                Call REP1.addText(0, "Thickness= " & Math.Round(o.WebThickness, MyI.RoundDX) & MyI.UnitD, SECTION_TEXT_FONT)
                Call REP1.addText(0, "Plates= " & o.NPLATES, SECTION_TEXT_FONT)
                ' A linear profile needs only depth and length; any other profile type is
                ' described by the table from GenerateUserPTtable, and is left out if that table
                ' is Nothing.
                If o.PROFILE_TYPE = PileFinModule.PileFinConfiguration.ProfileTypeLinear Then
                    Call REP1.addText(0, "Shape: Rectangular - Depth= " & Math.Round(o.Diameter, MyI.RoundDX) & MyI.UnitD & ", Length= " & Math.Round(o.Length, MyI.RoundDX) & MyI.UnitD, SECTION_TEXT_FONT)
                Else
                    Dim tableFin(,) As String = o.GenerateUserPTtable(MyI)
                    If (tableFin Is Nothing) = False Then
                        Dim widths(tableFin.GetUpperBound(0)) As Integer
                        ArraySetVal(widths, 100)
                        Call REP1.addTable(0, widths, tableFin, DevExpress.XtraPrinting.BorderSide.All Or DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right, MyFontMedium, 1, True)
                    End If
                End If
                Return REP1.getReport
            Catch ex As Exception
                GenerateFinConfgig = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Draws a capacity envelope into an off-screen CorrelationValuePicker, captures it as an
        ''' image and adds it to REP1 at position 0. An empty GraphTitle keeps the default title.
        ''' </summary>
        Public Shared Sub AddDetaileSectionEnvelopeToReport(ByRef REP1 As XtraReportBuilder, ByRef DET As SectionAnalysis.SectionState, Optional GraphTitle As String = "")
            Dim graph As New correlationControl.CorrelationValuePicker
            graph.GraphControl.GraphPane.Border.IsVisible = False
            graph.GraphControl.GraphPane.Border.IsVisible = False
            graph.Width = 650 : graph.Height = 400
            graph.GraphTitle = "Axial load vs Moment Interaction Diagram"
            If GraphTitle <> "" Then graph.GraphTitle = GraphTitle
            graph.XAxisTitle = "Bending moment M (" & MOD_3D_Project.GeneralInfo().UnitM & ")"
            graph.YAxisTitle = "Axial Load N (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            ' The single black curve takes its point series from DET.Strains and DET.Capacities,
            ' in that order.
            Dim CURVE As New correlationControl.GraphCurve("P-N", Drawing.Color.Black, DET.Strains, DET.Capacities)
            Call graph.addCurve(CURVE)
            ' The control is never shown; GetImage renders the 650 by 400 graph pane straight to
            ' an image.
            Dim IMG As Drawing.Image = graph.GraphControl.GetImage
            ' The capture is redrawn onto a white 600 by 400 bitmap, so the 650-pixel width is
            ' scaled down to 600.
            Dim IM1 As New Drawing.Bitmap(600, 400)
            Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(IM1)
            g.Clear(Drawing.Color.White)
            g.DrawImage(IMG, 0, 0, IM1.Width, IM1.Height)
            ' IM1 goes to the report and is not disposed here, while g, IMG and graph are released
            ' after it has been added.
            Call REP1.addImage(0, IM1)
            g.Dispose()
            IMG.Dispose()
            graph.Dispose()
        End Sub

    End Class
End Module
