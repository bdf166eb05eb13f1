' Builds two report fragments with DevExpress XtraReports: soil property tables that cover only
' the soils used by the design sections, and a tieback property table that covers only the
' tiebacks used. Each function creates an XtraReportBuilder, adds text blocks taken from
' ReportContent, and fills a two-dimensional string array indexed as (column, row). The first two
' rows hold labels and units. The array goes to addTable, and the function returns getReport. The
' soil function adds the bearing and lateral tables only when the design sections call for them,
' and it colors cells after each table is built. Any exception makes either function return
' Nothing instead of a partial report.
Option Explicit On
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports System.Drawing.Drawing2D
Imports Core
Imports DevExpress.Utils.Drawing


Partial Module Reports
    Partial Public Class SubReport
        '-------------------------------------------------

        Public Shared Function soilLayersForHelicals() As XtraReport
            ' Everything up to getReport is inside the Try. An empty DesignSections collection, or
            ' a UsedSoils array left unassigned, throws here and sends the function to the Catch,
            ' which returns Nothing.
            Try
                'Initialize
                Dim XRB = New XtraReportBuilder

                'Find the last soil number used
                Dim i As Integer
                ' This count of all sleeves is replaced further down by the upper bound of
                ' UsedSoils, so the row loops cover only the soils actually used.
                i = MOD_3D_Project.Project3D.Sleeves.Count - 1              '0 based

                'SOILLAYER TABLE
                XRB.addSpace(4)
                ' The introductory paragraph for the soil section comes from the "SoilLayers"
                ' content block, not from a literal string.
                XRB.addLines(0, ReportContent.getBlock("SoilLayers", "text"), SECTION_TEXT_FONT)
                Dim UsedSoils() As Integer
                ' This call fills UsedSoils with indexes into Project3D.Sleeves. Every later row
                ' loop reads soil data through these indexes, so row order follows UsedSoils
                ' order.
                MODsoils.UsedSoilsInAllDesignSections(MOD_3D_Project.DesignSections, MOD_3D_Project.Project3D.Borings, UsedSoils)

                'Are there design sections for lateral
                Dim LateralAnalysis As Boolean
                ' This is called on the first design section but is given the whole collection.
                ' The result decides whether the lateral table is built at the end.
                LateralAnalysis = MOD_3D_Project.DesignSections(0).LateralAnalysisToBePerformed(MOD_3D_Project.DesignSections)

                'Use the soils used in the design sections
                i = UsedSoils.GetUpperBound(0)
                ' There are eleven widths, one per column of TS: nine at 65 and two at 50, 685 in
                ' total.
                Dim ColWs(10) As Integer    'C1,C2,C3,C4,C5,C6,C7,C8,C9,C10,C11
                ColWs(0) = 65
                ColWs(1) = 65
                ColWs(2) = 65       'unit weight
                ColWs(3) = 65       'friction angle
                ColWs(4) = 65       'cohesion'
                ColWs(5) = 65
                ColWs(6) = 65
                ColWs(7) = 65
                ColWs(8) = 65
                ColWs(9) = 50
                ColWs(10) = 50

                'Fill an array and a table with soil info
                Dim TS(10, i + 2) As String         'Add 2 because the column header needs two rows
                ' Row 0 of TS holds the column labels and row 1 holds the units. The units come
                ' from the project's GeneralInfo, so the headers follow the project's unit
                ' settings.
                TS(0, 0) = "Name"
                TS(1, 0) = GREEK_GAMMA + "tot"
                TS(2, 0) = GREEK_GAMMA + "moist"
                TS(3, 0) = GREEK_PHI
                TS(4, 0) = "c'"
                TS(5, 0) = "Su"
                TS(6, 0) = "qBond"
                TS(0, 1) = " "
                TS(1, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitDS + ")"
                TS(2, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitDS + ")"
                TS(3, 1) = "(deg)"
                TS(4, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitC + ")"
                TS(5, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitC + ")"
                TS(6, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitQ + ")"
                'Nonlateral data
                TS(7, 0) = "Elastic"
                TS(7, 1) = "model"
                TS(8, 0) = "E"
                TS(8, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitS + ")"
                TS(9, 0) = "Exponent"
                TS(9, 1) = "-"
                TS(10, 0) = "Color"
                TS(10, 1) = " "
                '-------------------------
                Dim SL As Integer
                ' Each used soil fills one data row, starting at row 2 after the two header rows.
                ' For example, three used soils give i = 2, TS sized (10, 4), and data in rows 2,
                ' 3 and 4.
                For SL = 0 To i
                    Dim ii As Integer
                    ii = UsedSoils(SL)
                    TS(0, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).Name
                    TS(1, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).UnitWeightTotal, 2).ToString
                    TS(2, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).UnitWeightDry, 2).ToString
                    TS(3, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).FrictionAngle, 2).ToString
                    TS(4, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).Cohesion, 2).ToString     'cohesion
                    ' Su is shown only for SoilType 1 (cohesive). Every other type gets "N/A".
                    If MOD_3D_Project.Project3D.Sleeves(ii).SoilType = 1 Then      'cohesive
                        TS(5, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).UndrainedShearStrength, 2).ToString
                    Else
                        TS(5, SL + 2) = "N/A"     'Su
                    End If
                    TS(6, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).Bond, 2).ToString    'bond stress
                    ' The color cell stays blank here because its background is painted after the
                    ' table exists. The exponent column defaults to "-" and is overwritten only by
                    ' the exponential model below.
                    TS(10, SL + 2) = " "
                    TS(9, SL + 2) = "-"
                    'Elastic
                    Select Case MOD_3D_Project.Project3D.Sleeves(ii).Model
                        Case 0      'linear
                            TS(7, SL + 2) = "Linear"
                        Case 1      'exponential
                            TS(7, SL + 2) = "EXP"
                            ' Only the exponential model shows an exponent, rounded to three
                            ' decimals. The Double is converted to String implicitly on
                            ' assignment.
                            TS(9, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).ModulusExponent, 3)
                        Case 2      'subgrade
                            TS(7, SL + 2) = "SUB"
                        Case 3
                            TS(7, SL + 2) = "SIMC"
                    End Select
                    TS(8, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).ElasticModulus, 2)
                Next SL
                XRB.addSpace(4)
                Dim TB As DevExpress.XtraReports.UI.XRTable
                ' The table is kept so its cells can be colored next. The trailing arguments are
                ' the same as those used for every table in this file.
                TB = XRB.addTable(0, "Soil type property data", ColWs, TS, BorderSide.All, TABLE_FONT, 2, True)
                'Color the cells
                For SL = 2 To i + 2
                    TB.Rows(SL + 1).Cells(10).BackColor = MOD_3D_Project.Project3D.Sleeves(UsedSoils(SL - 2)).Color
                Next SL
                XRB.addLine(0, " ", SECTION_TEXT_FONT)

                'Soils for ULT bearing
                If MOD_3D_Project.DesignSections(0).UsesUserDefinedBearing(MOD_3D_Project.DesignSections) Then
                    ' This table is added only when at least one design section uses user-defined
                    ' bearing. It lists every used soil, not only the soils in those sections.
                    XRB.addLines(0, "Atleast one design section uses user defined values for bearing:", SECTION_TEXT_FONT)
                    'Fill array and create table
                    Dim ColWs2(1) As Integer
                    Dim TS2(2, i + 2) As String         'Add 2 because the column header needs two rows
                    TS2(0, 0) = "Name"
                    TS2(1, 0) = "q.Bearing.ULT"
                    TS2(0, 1) = " "
                    TS2(1, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitS + ")"
                    ColWs2(0) = 80
                    ColWs2(1) = 120
                    For SL = 0 To i
                        Dim iii As Integer
                        iii = UsedSoils(SL)
                        TS2(0, SL + 2) = MOD_3D_Project.Project3D.Sleeves(iii).Name
                        ' Ultimate bearing is rounded to one decimal more than the project's
                        ' RoundF setting. With RoundF = 2 it shows three decimals.
                        TS2(1, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(iii).qBearingULT, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    Next SL
                    XRB.addTable(0, "Soil type user defined Ultimate bearing values", ColWs2, TS2, BorderSide.All, TABLE_FONT, 2, True)
                End If

                'Lateral soils
                Dim ColWs3(6) As Integer
                ' There are seven widths, with the model column twice as wide as the others to fit
                ' names such as "Stiff clay no free water"; the total is 570.
                ColWs3(0) = 65      'name
                ColWs3(1) = 130     'P-Y type
                ColWs3(2) = 75      'Ksub - sand
                ColWs3(3) = 75      'e50 - clay creep load test
                ColWs3(4) = 75      'qU
                ColWs3(5) = 75      'RQD
                ColWs3(6) = 75      'krm
                ' The lateral table is built only when lateral analysis is to be performed.
                ' Without it, no lateral section appears in the report.
                If LateralAnalysis Then
                    'Fill in array and write it for each soil from UsedSoils array
                    Dim TS3(6, i + 2) As String         'Add 2 because the column header needs 2 rows
                    TS3(0, 0) = "Name"
                    TS3(1, 0) = "Model"
                    TS3(2, 0) = "Ksub"      'sand
                    TS3(3, 0) = "e50"       'stiff clay
                    TS3(4, 0) = "qU"        'soft rock
                    TS3(5, 0) = "RQD"       'soft rock
                    TS3(6, 0) = "krm"       'efficiency of mass of rock
                    TS3(0, 1) = " "
                    TS3(1, 1) = "Model"
                    TS3(2, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitFSUB + ")"
                    TS3(3, 1) = " "
                    TS3(4, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitS + ")"
                    TS3(5, 1) = "(%)"
                    TS3(6, 1) = " "
                    Dim modelS As String = " "
                    Dim TB3 As DevExpress.XtraReports.UI.XRTable
                    For SL = 0 To i
                        Dim ii As Integer
                        ii = UsedSoils(SL)
                        TS3(0, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).Name
                        ' Each row is reset to "-" first, so only the parameters that belong to
                        ' the soil's P-Y model show values. Sand and silt show Ksub, clay models
                        ' show e50, and soft rock shows qU, RQD and krm.
                        TS3(1, SL + 2) = "-"
                        TS3(2, SL + 2) = "-"
                        TS3(3, SL + 2) = "-"
                        TS3(4, SL + 2) = "-"
                        TS3(5, SL + 2) = "-"
                        TS3(6, SL + 2) = "-"
                        ' modelS is reset for each soil so an unmatched PYmodel shows a blank
                        ' model name instead of the previous soil's name.
                        modelS = " "
                        Select Case MOD_3D_Project.Project3D.Sleeves(ii).PYmodel
                            Case 0      'sand API
                                modelS = "Sand API"
                                ' For the sand and silt models, kReese fills the Ksub column,
                                ' rounded to the project's RoundF decimals.
                                TS3(2, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).kReese, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                            Case 1      'sand Reese
                                TS3(2, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).kReese, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                                modelS = "Sand Reese"
                            Case 2      'silt
                                TS3(2, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).kReese, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                                modelS = "Silt Reese"
                            Case 6      'soft clay
                                ' e50 is written unrounded for all three clay models, 6, 3 and 4.
                                ' The order of the Case clauses does not affect which one matches.
                                TS3(3, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).e50
                                modelS = "Soft clay"
                            Case 3      'clay / no water
                                TS3(3, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).e50
                                modelS = "Stiff clay no free water"
                            Case 4      'clay - with water
                                TS3(3, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).e50
                                modelS = "Stiff clay free water"
                            Case 5      'soft rock
                                modelS = "Soft rock"
                                ' Soft rock is the only model that fills three parameter columns.
                                ' qU is rounded to three decimals, while RQD and krm are written
                                ' as stored.
                                TS3(4, SL + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(ii).RockQu, 3)
                                TS3(5, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).RQD
                                TS3(6, SL + 2) = MOD_3D_Project.Project3D.Sleeves(ii).Krm
                            Case Else           '(no action)
                        End Select
                        TS3(1, SL + 2) = modelS
                    Next SL
                    TB3 = XRB.addTable(0, "Soil type: Lateral pile analysis data", ColWs3, TS3, BorderSide.All, TABLE_FONT, 2, True)
                    'Color the cells
                    For SL = 2 To i + 2
                        TB3.Rows(SL + 1).Cells(0).BackColor = MOD_3D_Project.Project3D.Sleeves(UsedSoils(SL - 2)).Color
                    Next SL
                    XRB.addLine(0, " ", SECTION_TEXT_FONT)
                End If

                'Export
                soilLayersForHelicals = XRB.getReport()
            Catch ex As Exception
                ' Callers have to treat Nothing as "section not available", since the exception
                ' itself is discarded.
                soilLayersForHelicals = Nothing      'indicate failure
            End Try
        End Function

        ''' <summary>
        ''' Builds the tieback section. Rows cover only the tiebacks used in the design sections,
        ''' and the function returns Nothing when none are found or anything fails.
        ''' </summary>
        Public Shared Function tiebacks() As XtraReport
            'Initialize
            Dim XRB = New XtraReportBuilder
            ' L holds the title label returned by addLine so that its border can be styled after
            ' it is added.
            Dim L As DevExpress.XtraReports.UI.XRLabel          'Use for getting the label object to change

            'Find the last tieback number used
            Dim i As Integer
            Try
                ' This first value is overwritten by the UsedTiebacks bound when the lookup
                ' succeeds. On failure the function exits through the Catch, so it is never used
                ' to size the table.
                i = MOD_Tiebacks.Tiebacks.GetUpperBound(0)

                'Tiebacks used in the design sections
                Dim UsedTiebacks() As Integer
                ' A False result is turned into an exception on purpose. The Catch then returns
                ' Nothing, so the report gets no tieback section instead of an empty table.
                If MOD_Tiebacks.UsedTiebacksInAllDesignSections(MOD_3D_Project.DesignSections(), UsedTiebacks) Then
                    i = UsedTiebacks.GetUpperBound(0)
                Else
                    Throw New Exception
                End If

                'TIEBACK TABLE
                L = XRB.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Tieback", "title"), SECTION_TITLE_FONT)
                L.Borders = BorderSide.Bottom
                L.BorderWidth = 2
                XRB.addSpace(4)
                XRB.addLines(0, ReportContent.getBlock("Tieback", "text"), SECTION_TEXT_FONT)
                Dim STres, LTres As String
                ' The two resource strings are used both in the WireModel header, as
                ' "strands/linear", and in each row to name the tieback's model.
                STres = lstr(263)      'Strands
                LTres = lstr(264)      'Linear
                ' There are sixteen column widths, 648 in total, kept narrow because this table
                ' has many columns.
                Dim ColWs(15) As Integer        'column widths
                ColWs(0) = 50      'Name
                ColWs(1) = 35       'Fy
                ColWs(2) = 35       'Fc
                ColWs(3) = 35       'Dfix
                ColWs(4) = 35       'Number of bars/strands
                ColWs(5) = 40       'Dinternal
                ColWs(6) = 35       'Afree
                ColWs(7) = 40       'Efree
                ColWs(8) = 40       'Pa STR
                ColWs(9) = 40       'Pu STR
                ColWs(10) = 40      'Presgr
                ColWs(11) = 40      'FSgeo
                ColWs(12) = 50      'UserGeoCap
                ColWs(13) = 40      'Pa GEO
                ColWs(14) = 40      'Pu GEO
                ColWs(15) = 53      'wire model

                ' As in the soil tables, row 0 holds labels, row 1 holds units and tieback rows
                ' start at row 2. For example, two used tiebacks give TS sized (15, 3).
                Dim TS(15, i + 2) As String         'Add 2 because the column header needs 2 rows
                TS(0, 0) = "Name"
                TS(1, 0) = "Fy"
                TS(2, 0) = "Fc'"
                TS(3, 0) = "Dfix"
                TS(4, 0) = "Number"
                TS(5, 0) = "Dinside"
                TS(6, 0) = "Afree"
                TS(7, 0) = "Efree"
                TS(8, 0) = "Pa STR"
                TS(9, 0) = "Pu STR"
                TS(10, 0) = "PresGr"
                TS(11, 0) = "FSgeo"
                TS(12, 0) = "UserGcap"
                TS(13, 0) = "Pa GEO"
                TS(14, 0) = "Pu GEO"
                TS(15, 0) = "WireModel"

                TS(0, 1) = ""
                TS(1, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitFy + ")"
                TS(2, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitFy + ")"
                TS(3, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitD + ")"
                ' The unit row under "Number" shows the word "Strands" instead of a unit, because
                ' Nstrands is a count.
                TS(4, 1) = "Strands"
                TS(5, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitD + ")"
                TS(6, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitA + ")"
                TS(7, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitFy + ")"
                TS(8, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitF + ")"
                TS(9, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitF + ")"
                TS(10, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitQ + ")"
                TS(11, 1) = ""
                TS(12, 1) = ""
                TS(13, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitF + ")"
                TS(14, 1) = "(" + MOD_3D_Project.Project3D.GeneralInfo.UnitF + ")"
                TS(15, 1) = STres + "/" + LTres

                Dim i1 As Integer
                ' Each entry of UsedTiebacks is an index into MOD_Tiebacks.Tiebacks. Rows appear
                ' in the order of that array.
                For i1 = 0 To i
                    Dim ii As Integer
                    ii = UsedTiebacks(i1)
                    TS(0, i1 + 2) = MOD_Tiebacks.Tiebacks(ii).Name
                    TS(1, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).YieldStrength, 2).ToString
                    TS(2, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).ConcreteStrength, 2).ToString
                    TS(3, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Dfix, 3).ToString
                    ' The strand count is written as-is, without rounding, while diameters use
                    ' three decimals and forces use one.
                    TS(4, i1 + 2) = MOD_Tiebacks.Tiebacks(ii).Nstrands.ToString
                    TS(5, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Dinternal, 3).ToString
                    TS(6, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Afree, 2).ToString
                    TS(7, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Efree, 2).ToString
                    TS(8, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Fall, 1).ToString
                    TS(9, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Fmax, 1).ToString
                    ' Grout pressure is shown only for pressured tiebacks. The others show "N/A".
                    If MOD_Tiebacks.Tiebacks(ii).IsPressured Then
                        TS(10, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).Pressure, 2).ToString
                    Else
                        TS(10, i1 + 2) = "N/A"
                    End If
                    TS(11, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).GeoSafetyFactor, 1).ToString
                    ' This column prints the Boolean itself, so the cell reads "True" or "False".
                    TS(12, i1 + 2) = MOD_Tiebacks.Tiebacks(ii).UserGeoCap.ToString
                    'Geo capacities
                    If MOD_Tiebacks.Tiebacks(ii).UserGeoCap Then
                        TS(13, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).FallGEO, 1).ToString
                        TS(14, i1 + 2) = Math.Round(MOD_Tiebacks.Tiebacks(ii).FmaxGEO, 1).ToString
                    Else
                        TS(13, i1 + 2) = "N/A"
                        TS(14, i1 + 2) = "N/A"
                    End If
                    ' IIf returns the strands or linear label as an Object, which is converted to
                    ' String here. Both branches are plain variables, so evaluating both has no
                    ' side effect.
                    TS(15, i1 + 2) = IIf(MOD_Tiebacks.Tiebacks(ii).UseWire, STres, LTres)
                Next i1
                ' This overload is called without a table title, and the returned table is not
                ' kept because no cells are colored afterward.
                XRB.addTable(0, ColWs, TS, BorderSide.All, TABLE_FONT, 2, True)
                ' The legend block from ReportContent follows the table, so it appears after the
                ' rows it explains.
                XRB.addLines(0, ReportContent.getBlock("Tieback", "legend"), SECTION_TEXT_FONT)

                'Export
                tiebacks = XRB.getReport()
            Catch ex As Exception
                ' Any failure, including the deliberate throw when no tiebacks are used, ends up
                ' here and returns Nothing.
                tiebacks = Nothing      'indicate failure
            End Try
        End Function

    End Class


End Module
