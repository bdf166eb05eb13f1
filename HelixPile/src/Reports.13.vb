' Builds DevExpress report sections for one design section of the loaded project: per-stage
' individual plate results, pile-head and trapezoidal load tables, support properties, support
' reactions and per-stage capacity checks. Each function reads its data from
' MOD_3D_Project.DesignSections by index and creates its own XtraReportBuilder. It adds a title
' line with a width of 600 and a 2-unit bottom border, then text and tables, and returns
' getReport. Any exception makes it return Nothing. Tables are two-dimensional string arrays whose
' first index is the column and whose second is the row, so the width arrays are sized from
' GetUpperBound(0). reactions and stressChecks embed one subreport per support, built by their
' private helpers.
Option Explicit On
Option Strict Off

Imports System.Windows.Forms
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports HelixPile.Reports

Partial Module Reports

    Partial Class SubReport

        ''' <summary>
        ''' Starts with a page break and a DS title, then takes one of two paths. In analysis mode 0
        ''' it writes one table per stage for the first anchor only, and only where that anchor is
        ''' active. In any other mode it walks every footing and its piles, but only for stages
        ''' flagged IncludeInReport. The caption is declared before the stage loop, and the loop can
        ''' only change it to the end-bearing text.
        ''' </summary>
        Public Shared Function stagePlateResults(ByRef dsIndex As Integer) As XtraReport
            'deklaracija vars
            Dim myRep As New XtraReportBuilder

            ' Any failure inside, such as a bad dsIndex or an unfilled table, returns Nothing
            ' rather than a partial report.
            Try
                'Svi podaci vezana uz konkretnu ploču
                myRep.addPageBreak()
                With myRep
                    With myRep.addLine(SECTION_TITLE_LEFT, 600, "Individual plate results, DS: " & dsIndex, SECTION_TITLE_FONT)
                        .Borders = BorderSide.Bottom : .BorderWidth = 2
                    End With
                End With
                Dim myds = MOD_3D_Project.DesignSections(dsIndex)
                ' Only mode 0 uses the single anchor Anchors3(0); every other value uses the
                ' pile-cap layout under Footings.
                If myds.DeepFNDanalysisMode = 0 Then
                    Dim sName = "Helical plate results"

                    For stageIndex = 0 To myds.Stages.Count - 1
                        If myds.Anchors3(0).IsActive(stageIndex) Then
                            If Not myds.Anchors3(0).IsHelical Then
                                sName = "Pile end bearing results"
                            End If

                            Dim arrString(,) As String
                            ' arrString is still Nothing before this call. If the call leaves it
                            ' unset, GetUpperBound on the next line throws and the whole function
                            ' returns Nothing.
                            myds.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(arrString, myds, stageIndex, myds.Anchors3(0).MyRes)
                            ' One width per column. For example, a 4-column table has upper bound
                            ' 3, which gives widths {80, 60, 60, 60} once the first column is set
                            ' to 80 below.
                            Dim myWidth As Integer() = New Integer(arrString.GetUpperBound(0)) {}
                            For i = 1 To myWidth.GetUpperBound(0)
                                myWidth(i) = 60
                            Next
                            myWidth(0) = 80
                            myRep.addTable(0, "Table: " & sName & ", stage " & stageIndex, myWidth, arrString, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                            myRep.addSpace(10)

                        End If

                    Next
                Else
                    ' Unlike the mode-0 path, stages not marked IncludeInReport are skipped
                    ' entirely.
                    For stageIndex = 0 To myds.Stages.Count - 1
                        If (myds.Stages(stageIndex).IncludeInReport) Then
                            For Each pc In myds.Footings
                                ' A cap heading is written only for caps active in this stage.
                                ' Within it, each pile element active in the stage gets its own
                                ' table captioned with the pile name.
                                If pc.IsActive(stageIndex) Then
                                    myRep.addText(0, "Individual plate results for pile cap:" & pc.Name, SECTION_TEXT_FONT)
                                    For Each mypile In pc.Piles
                                        If (mypile.Element.IsActive(stageIndex)) Then
                                            Dim sName = "helical plate results"
                                            If Not mypile.Element.IsHelical Then
                                                sName = " end bearing results"
                                            End If

                                            Dim arrString(,) As String
                                            ' Each pile element fills the table from its own
                                            ' results (mypile.Element.MyRes), while the design
                                            ' section and stage are shared.
                                            mypile.Element.MyPile.GenerateSummaryTable_IndividualPlates(arrString, myds, stageIndex, mypile.Element.MyRes)
                                            Dim myWidth As Integer() = New Integer(arrString.GetUpperBound(0)) {}
                                            For i = 1 To myWidth.GetUpperBound(0)
                                                myWidth(i) = 60
                                            Next
                                            myWidth(0) = 80
                                            myRep.addTable(0, "Table: Pile " & mypile.Element.MyPile.Name & ", " & sName & ", stage " & stageIndex, myWidth, arrString, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                                            myRep.addSpace(10)
                                        End If

                                    Next
                                End If
                            Next

                        End If

                    Next

                End If

                Return myRep.getReport


            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Single-stage overload. It reports stage MyN for the first anchor without checking
        ''' whether it is active or included. The title shows the stage name, so an out-of-range MyN
        ''' throws while the title is built and the function returns Nothing.
        ''' </summary>
        Public Shared Function stagePlateResults(ByRef dsIndex As Integer, ByRef MyN As Integer) As XtraReport
            'deklaracija vars
            Dim myRep As New XtraReportBuilder

            Try
                'Svi podaci vezana uz konkretnu ploču
                myRep.addPageBreak()
                With myRep
                    With myRep.addLine(SECTION_TITLE_LEFT, 600, "Individual plate results, stage: " & MOD_3D_Project.DesignSections(dsIndex).Stages(MyN).Name & ", DS: " & dsIndex, SECTION_TITLE_FONT)
                        .Borders = BorderSide.Bottom : .BorderWidth = 2
                    End With
                End With

                Dim myds = MOD_3D_Project.DesignSections(dsIndex)
                Dim arrString(,) As String
                ' Same table generation as the mode-0 path of the other overload, limited to stage
                ' MyN.
                myds.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(arrString, myds, MyN, myds.Anchors3(0).MyRes)
                Dim myWidth As Integer() = New Integer(arrString.GetUpperBound(0)) {}
                For i = 1 To myWidth.GetUpperBound(0)
                    myWidth(i) = 60
                Next
                myWidth(0) = 80
                ' The caption is chosen per call from IsHelical, so it cannot carry over from
                ' another stage.
                myRep.addTable(0, "Table: " & IIf(myds.Anchors3(0).IsHelical, "Helical plate results", "Pile end bearing results") & ", stage " & MyN, myWidth, arrString, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                myRep.addSpace(10)
                Return myRep.getReport


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' 3D - Load Subreport subroutine
        ''' </summary>
        ''' <param name="DS">Design section</param>
        ''' <param name="dsIndex">Design section index</param>
        ''' <param name="iH">Support index</param>
        Public Shared Function LoadGroupData(ByRef DS As SummaryTableBuilder.DesignSection, ByVal dsIndex As Integer, ByRef iH As Integer) As XtraReport

            ' Reports the loads of one support iH of the given design section. It writes one table
            ' per point load, using DS.ProjectInfo to build it, and then, if any exist, one table
            ' per trapezoidal segment. Each table is followed by the compression/tension sign
            ' note.
            Dim myRep As New XtraReportBuilder

            Try
                'Opterecenja  u stupovima
                myRep.addPageBreak()
                With myRep
                    With myRep.addLine(SECTION_TITLE_LEFT, 600, "Summary of loads on pile head", SECTION_TITLE_FONT)
                        .Borders = BorderSide.Bottom : .BorderWidth = 2
                    End With
                    myRep.addSpace(5)
                    ' The table title text comes from the lstr lookup.
                    myRep.addLine(16, lstr(378), TABLE_TITLE_FONT)
                    For il = 0 To DS.Anchors3(iH).MyLoads.MyLoads.Count - 1
                        myRep.addLine(0, "Load: " & DS.Anchors3(iH).MyLoads.MyLoads(il).Name & ", type: " & LoadTypeHelpers.LoadTypeCatalog.QuickDescription(DS.Anchors3(iH).MyLoads.MyLoads(il).Type), SECTION_TEXT_FONT)
                        Dim arrString(,) As String
                        DS.Anchors3(iH).MyLoads.MyLoads(il).GenerateTable(arrString, DS.ProjectInfo)
                        ' Every column of a point-load table is 100 wide, including the first.
                        Dim myWidth As Integer() = New Integer(arrString.GetUpperBound(0)) {}
                        For i = 1 To myWidth.GetUpperBound(0)
                            myWidth(i) = 100
                        Next
                        myWidth(0) = 100
                        myRep.addTable(0, "Table: Load " & DS.Anchors3(iH).MyLoads.MyLoads(il).Name & " data", myWidth, arrString, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                        myRep.addLine(0, "Note: Positive loads = compression, Negative loads= Tension", SECTION_TEXT_FONT)
                        myRep.addSpace(10)


                    Next

                    'Opterecenja  u stupovima - trapezasto rasporedjena opterecenja
                    If DS.Anchors3(iH).myLoadsTrap.Segments.Count > 0 Then
                        ' This second heading appears only when the support has at least one
                        ' trapezoidal segment. Segment tables use 80 for every column and are
                        ' built without ProjectInfo.
                        With myRep.addLine(SECTION_TITLE_LEFT, 600, "Summary of trapezoidal loads along the Pile ", SECTION_TITLE_FONT)
                            .Borders = BorderSide.Bottom : .BorderWidth = 2
                        End With

                        For il = 0 To DS.Anchors3(iH).myLoadsTrap.Segments.Count - 1
                            myRep.addLine(0, "Load: " & DS.Anchors3(iH).myLoadsTrap.Segments(il).name & ", type: " & LoadTypeHelpers.LoadTypeCatalog.QuickDescription(DS.Anchors3(iH).myLoadsTrap.Segments(il).Type), SECTION_TEXT_FONT)
                            Dim arrString(,) As String
                            DS.Anchors3(iH).myLoadsTrap.Segments(il).GenerateTable(arrString)
                            Dim myWidth As Integer() = New Integer(arrString.GetUpperBound(0)) {}
                            For i = 1 To myWidth.GetUpperBound(0)
                                myWidth(i) = 80
                            Next
                            myWidth(0) = 80
                            myRep.addTable(0, "Table: Load " & DS.Anchors3(iH).myLoadsTrap.Segments(il).name & " data", myWidth, arrString, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                            myRep.addLine(0, "Note: Positive loads = compression, Negative loads= Tension", SECTION_TEXT_FONT)
                            myRep.addSpace(10)

                        Next
                    End If


                End With

                Return myRep.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lists every support of the design section. Each gets a type line, its X/Z/S coordinates
        ''' in the project length unit, a length line for some pile types, and a per-stage table of
        ''' properties. Returns Nothing when Anchors3 is Nothing or on any error.
        ''' </summary>
        Public Shared Function supportProperties(ByVal dsIndex As Integer) As XtraReport

            Try
                Dim DS As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
                Dim supports = MOD_3D_Project.DesignSections(dsIndex).Anchors3

                If Not supports Is Nothing Then

                    Dim myRep As New XtraReportBuilder

                    myRep.addPageBreak()
                    With myRep
                        ' Title, intro text and legend are all read from ReportContent blocks
                        ' keyed "SupportProperties".
                        With myRep.addLine(SECTION_TITLE_LEFT, ReportContent.getBlock("SupportProperties", "title"), SECTION_TITLE_FONT)
                            .Borders = BorderSide.Bottom : .BorderWidth = 2
                            .Width = 600
                        End With
                        .addSpace(4)
                        .addLines(0, ReportContent.getBlock("SupportProperties", "text"), SECTION_TEXT_FONT)

                        For i = 0 To supports.Count - 1

                            ' The type name is picked by adding the pile type value to 365. For
                            ' example, a type value of 2 reads lstr(367).
                            .addLine(0, lstr(363) & i & ": " & lstr(364) & lstr(365 + supports(i).MyPile.Type), SECTION_TEXT_FONT)

                            .addLine(0, "X = " & supports(i).MyPile.X & " " & MOD_3D_Project.GeneralInfo.UnitL & ", " & "Z = " & supports(i).MyPile.Z & " " & MOD_3D_Project.GeneralInfo.UnitL & ", " & "S = " & supports(i).MyPile.S & " " & MOD_3D_Project.GeneralInfo.UnitL, SECTION_TEXT_FONT)


                            ' In-situ piles show Lfree and Lfix rounded to 3 decimals. Simple,
                            ' fixed and free-end supports show Lfree as a single L. Any other type
                            ' gets no length line.
                            If supports(i).MyPile.Type = PileType.PilasteType.InsituPile Then
                                Dim lineString As String

                                lineString = "Lfree = " & Math.Round(supports(i).MyPile.Lfree, 3) & " " & MOD_3D_Project.GeneralInfo.UnitL & ", " &
                                "Lfix = " & Math.Round(supports(i).MyPile.Lfix, 3) & " " & MOD_3D_Project.GeneralInfo.UnitL

                                ' Rfix is appended only when stage 0 uses springs, whatever the
                                ' later stages do.
                                If DS.Stages(0).UseSprings Then lineString = lineString & ", " & "Rfix = " & supports(i).MyPile.Rfix & " %"
                                .addLine(0, lineString, SECTION_TEXT_FONT)

                            ElseIf supports(i).MyPile.Type = PileType.PilasteType.SimpleSupport Or supports(i).MyPile.Type = PileType.PilasteType.FixedEnd Or supports(i).MyPile.Type = PileType.PilasteType.FreeEnd Then

                                .addLine(0, "L = " & Math.Round(supports(i).MyPile.Lfree, 3) & " " & MOD_3D_Project.GeneralInfo.UnitL, SECTION_TEXT_FONT)
                            End If

                            Dim PropName = "Properties"
                            'pocetak tabele
                            .addLine(0, lstr(371) & PropName, SECTION_TEXT_FONT)
                            ' Six columns of 100, matching the six captions set below.
                            Dim myWidth(5) As Integer
                            myWidth(0) = 100
                            myWidth(1) = 100
                            myWidth(2) = 100
                            myWidth(3) = 100
                            myWidth(4) = 100
                            myWidth(5) = 100

                            ' If the strings XML has no such node, SelectSingleNode returns
                            ' Nothing, InnerText throws, and the function returns Nothing.
                            Dim sALL = strings.SelectSingleNode("Str263").InnerText '"ALL"
                            Dim sNone = strings.SelectSingleNode("Str264").InnerText '"None"

                            Dim myString(,) As String
                            ' Rows are two header rows (caption and unit) plus one per stage in
                            ' MyPile.IsActive. For example, 4 stages give upper bound 3, so ReDim
                            ' (5, 5) makes rows 0 to 5, with stage j in row j + 2.
                            ReDim myString(5, supports(i).MyPile.IsActive.GetUpperBound(0) + 2)
                            myString(0, 0) = "Stage No"
                            myString(1, 0) = "Active"
                            myString(2, 0) = "Prestress"
                            myString(3, 0) = "Slab live load"
                            myString(4, 0) = "User add. strain"
                            myString(5, 0) = "Is base slab"

                            myString(0, 1) = " "
                            myString(1, 1) = sALL & "/" & sNone
                            myString(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                            myString(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitS & ")"
                            myString(4, 1) = "+expansion"
                            myString(5, 1) = "Yes/No"


                            For j = 0 To supports(i).MyPile.IsActive.GetUpperBound(0)
                                myString(0, j + 2) = j.ToString
                                ' The row count comes from MyPile.IsActive, but the Active cell
                                ' reads the support's own IsActive for the same stage.
                                myString(1, j + 2) = IIf(supports(i).IsActive(j), sALL, sNone)

                                ' Prestress is shown only when the type is neither FreeEnd nor
                                ' LinearSupport and the stage is prestressed. The value is rounded
                                ' to 3 decimals; every other case shows a dash.
                                If supports(i).MyPile.Type <> PileType.PilasteType.FreeEnd And supports(i).MyPile.Type <> PileType.PilasteType.LinearSupport Then
                                    If supports(i).MyPile.IsPrestressed(j) Then myString(2, j + 2) = Math.Round(supports(i).MyPile.Prestress(j), 3).ToString Else myString(2, j + 2) = " - "
                                Else
                                    myString(2, j + 2) = " - "
                                End If

                                If supports(i).MyPile.Type = PileType.PilasteType.FreeEnd Then
                                    myString(3, j + 2) = "-"
                                Else
                                    myString(3, j + 2) = " - "
                                End If

                                myString(4, j + 2) = " - "
                                myString(5, j + 2) = " - "
                            Next j

                            ' This overload is called without a table title; the "Properties" line
                            ' above serves as its caption.
                            .addTable(8, myWidth, myString, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                            .addSpace(4)
                        Next

                        .addLines(0, ReportContent.getBlock("SupportProperties", "legend"), SECTION_TEXT_FONT)

                    End With

                    Return myRep.getReport

                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds a two-column table of stage number and reaction for one support, captioned with
        ''' lstr(363) plus the support index. Rows are one header, one unit row and one per Fx
        ''' entry. For example, 3 Fx values give rows 0 to 4, with stage j in row j + 2.
        ''' </summary>
        Private Shared Function reaction(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer) As XtraReport

            Try
                Dim myRep As New XtraReportBuilder
                ' tabela
                ' naslov
                Dim myWidth(1) As Integer
                myWidth(0) = 100
                myWidth(1) = 100

                Dim myString(1, sp.MyRes.Fx.Length + 1) As String
                myString(0, 0) = "Stage No"
                myString(1, 0) = "R"
                myString(0, 1) = ""
                myString(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

                For j = 0 To sp.MyRes.Fx.GetUpperBound(0)

                    myString(0, j + 2) = j.ToString
                    ' The reaction is MyRes.Fx for the stage, rounded to 3 decimals, and it is
                    ' written whether or not the stage is active.
                    myString(1, j + 2) = Math.Round(sp.MyRes.Fx(j), 3).ToString

                Next j
                myRep.addTable(0, lstr(363) & index, myWidth, myString, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Return myRep.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Wraps one reaction subreport per support between the ReportContent "SupportReactions"
        ''' title/text and its legend. Unlike the other public builders here, it inserts no page
        ''' break.
        ''' </summary>
        Public Shared Function reactions(ByVal dsIndex As Integer) As XtraReport

            Dim myRep As New XtraReportBuilder

            Try

                Dim DS As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
                Dim Supports = MOD_3D_Project.DesignSections(dsIndex).Anchors3

                ' A Nothing support list returns Nothing instead of an empty section.
                If Not Supports Is Nothing Then

                    With myRep
                        With myRep.addLine(SECTION_TITLE_LEFT, ReportContent.getBlock("SupportReactions", "title"), SECTION_TITLE_FONT)
                            .Borders = BorderSide.Bottom : .BorderWidth = 2
                            .Width = 600
                        End With
                        .addSpace(4)
                        .addLines(0, ReportContent.getBlock("SupportReactions", "text"), SECTION_TEXT_FONT)

                        For i = 0 To Supports.Count - 1

                            .addSpace(4)
                            ' A failing helper returns Nothing, and that Nothing is passed
                            ' straight to addSubreport.
                            myRep.addSubreport(0, reaction(Supports(i), i))

                        Next

                        .addLines(0, ReportContent.getBlock("SupportReactions", "legend"), SECTION_TEXT_FONT)
                    End With
                    Return myRep.getReport

                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds one support's check table with stage number and three ratio columns (CAP, STR,
        ''' GEO), each rounded to 3 decimals. There is a single header row and no unit row, so stage
        ''' j sits in row j + 1. The row count follows MyRes.Fx, and inactive stages show N/A in all
        ''' three ratio columns.
        ''' </summary>
        Private Shared Function stressCheck(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer) As XtraReport
            Dim myRep As New XtraReportBuilder

            Try
                ' naslov
                myRep.addLine(16, lstr(363) & index, TABLE_TITLE_FONT)

                ' tabela

                Dim myWidth(3) As Integer
                myWidth(0) = 80
                myWidth(1) = 80
                myWidth(2) = 80
                myWidth(3) = 80

                ' Sized from Fx, so the StressCheck arrays and IsActive must hold at least as many
                ' stages as Fx, or indexing throws and Nothing is returned.
                Dim myString(3, sp.MyRes.Fx.GetUpperBound(0) + 1) As String
                myString(0, 0) = "Stage No"
                myString(1, 0) = "R/CAP"
                myString(2, 0) = "R/STR"
                myString(3, 0) = "R/GEO"


                For j = 0 To sp.MyRes.Fx.GetUpperBound(0)
                    myString(0, j + 1) = j.ToString
                    If sp.IsActive(j) Then
                        myString(1, j + 1) = Math.Round(sp.MyRes.StressCheck(j), 3).ToString
                        myString(2, j + 1) = Math.Round(sp.MyRes.StressCheckSTR(j), 3).ToString
                        myString(3, j + 1) = Math.Round(sp.MyRes.StressCheckGEO(j), 3).ToString
                    Else
                        myString(1, j + 1) = "N/A"
                        myString(2, j + 1) = "N/A"
                        myString(3, j + 1) = "N/A"
                    End If

                Next j
                ' A second title line, built from two lstr pieces around the support index,
                ' follows the lstr(363) line written first.
                myRep.addLine(16, lstr(438) & index & lstr(439), TABLE_TITLE_FONT)

                myRep.addTable(0, myWidth, myString, BorderSide.All, SECTION_TEXT_FONT, 1, True)

                Return myRep.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lists capacity-check subreports under the lstr(374) title, only for in-situ, simple,
        ''' fixed-end and free-end supports. Other types, such as LinearSupport, are skipped
        ''' silently. There is no page break, intro text or legend.
        ''' </summary>
        Public Shared Function stressChecks(ByVal dsIndex As Integer) As XtraReport
            Dim myRep As New XtraReportBuilder

            Try
                Dim DS As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
                Dim Supports = MOD_3D_Project.DesignSections(dsIndex).Anchors3

                ' As in reactions, a missing support list returns Nothing rather than a title-only
                ' section.
                If Not Supports Is Nothing Then

                    With myRep

                        With myRep.addLine(SECTION_TITLE_LEFT, lstr(374), SECTION_TITLE_FONT)
                            .Borders = BorderSide.Bottom : .BorderWidth = 2
                            .Width = 600
                        End With

                        For i = 0 To Supports.Count - 1

                            If Supports(i).MyPile.Type = PileType.PilasteType.InsituPile Or Supports(i).MyPile.Type = PileType.PilasteType.SimpleSupport Or Supports(i).MyPile.Type = PileType.PilasteType.FixedEnd Or Supports(i).MyPile.Type = PileType.PilasteType.FreeEnd Then
                                .addSpace(4)
                                myRep.addSubreport(0, stressCheck(Supports(i), i))
                            End If
                        Next
                    End With
                    Return myRep.getReport

                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
