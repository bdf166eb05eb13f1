Imports System.Math
Imports DevExpress.XtraReports.UI

Imports MathNet.Numerics
Imports MathNet.Numerics.Integration
Imports MathNet.Numerics.Interpolation



Partial Friend Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>Pile group pile cap contour results</summary>
        Public Shared Function PileGroupPileCapShearVxxcontours(ByRef mystageID As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                ' The argument is used only as an index into CountryLookup.DesignSections. It is
                ' passed ByRef, but this method never assigns it.
                Dim pfs As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(mystageID)
                ' A section with no footings gives Nothing rather than an empty report. Callers
                ' must handle Nothing, which is also what any exception produces.
                If pfs.Footings.Count = 0 Then Return Nothing
                ' The builder collects the page break, title, captions and images in the order
                ' they are added. getReport at the end turns them into the finished XtraReport.
                Dim myreport As New Reports.XtraReportBuilder
                myreport.addPageBreak()
                ' addLine returns the XRLabel it created, so the border, border width and width
                ' set on the next lines style only this title.
                Dim titleLabel As XRLabel = myreport.addLine(BinaryResources.GetInt(70), TextDecoder.Decode("", 60842) & pfs.Name, TitleFont)
                titleLabel.Borders = BinaryResources.GetInt(19)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                titleLabel.Width = BinaryResources.GetInt(340)

                Dim lastMemberIndex As Integer = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))

                For Each myfooting As FootingModule.Footing In pfs.Footings
                    ' The stage index i runs over the bounds of this footing's IsActive array.
                    ' That same index also reads pfs.Stages(i), so the section must hold a stage
                    ' for every index the array covers.
                    For i As Integer = BinaryResources.GetInt(1) To myfooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step 1
                        ' VB's And does not short-circuit. Both pfs.Stages(i) and
                        ' myfooting.IsActive(i) are evaluated for every i, even when the first
                        ' test is False.
                        If pfs.Stages(i).IncludeInReport = True And myfooting.IsActive(i) = True Then


                            ' The caption names the footing and the stage. It is added before the
                            ' image, so it appears above the picture it describes.
                            myreport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62760) & myfooting.Name & TextDecoder.Decode("", 62273) & pfs.Stages(i).Name, BodyFont)

                            'add image
                            Dim myimage As New System.Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(340))
                            ' The plan is drawn into an in-memory bitmap through this Graphics
                            ' object. The finished bitmap is then handed to the report as an
                            ' image.
                            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myimage)
                            ' A new Bitmap starts out transparent. Clearing it to white gives the
                            ' drawing an opaque background in the report.
                            g.Clear(System.Drawing.Color.White)
                            ' The four contour methods in this class make the same call and differ
                            ' only in this seventh argument (resources 15, 16, 17 and 18) and in
                            ' their decoded caption texts. The argument picks which result set
                            ' DrawReportPlan paints.
                            myfooting.DrawReportPlan(BinaryResources.GetInt(1), g, BinaryResources.GetInt(2120), BinaryResources.GetInt(340), pfs, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(15), BinaryResources.GetInt(1))
                            myreport.addImage(BinaryResources.GetInt(1), myimage)
                        End If
                    Next
                Next

                ' This is the only path that returns a report. It is reached even when no stage
                ' qualified, and then the report holds just the page break and the title.
                Return myreport.getReport
            Catch ex As Exception
                ' Every failure is swallowed. The caller gets the same Nothing as for a section
                ' without footings.
                Return Nothing
            End Try
        End Function

        ''' <summary>Pile group pile cap contour results</summary>
        Public Shared Function PileGroupPileCapShearVyycontours(ByRef mystageID As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                ' The setup matches the Vxx method above: a section lookup, an early Nothing when
                ' there are no footings, then a page break and a bordered title.
                Dim pfs As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(mystageID)
                If pfs.Footings.Count = 0 Then Return Nothing
                Dim myreport As New Reports.XtraReportBuilder
                myreport.addPageBreak()
                Dim titleLabel As XRLabel = myreport.addLine(BinaryResources.GetInt(70), TextDecoder.Decode("", 60186) & pfs.Name, TitleFont)
                titleLabel.Borders = BinaryResources.GetInt(19)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                titleLabel.Width = BinaryResources.GetInt(340)

                Dim lastMemberIndex As Integer = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))

                For Each myfooting As FootingModule.Footing In pfs.Footings
                    For i As Integer = BinaryResources.GetInt(1) To myfooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step 1
                        If pfs.Stages(i).IncludeInReport = True And myfooting.IsActive(i) = True Then


                            myreport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 58652) & myfooting.Name & TextDecoder.Decode("", 57564) & pfs.Stages(i).Name, BodyFont)

                            'add image
                            Dim myimage As New System.Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(340))
                            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myimage)
                            g.Clear(System.Drawing.Color.White)
                            ' Resource 16 is the plot selector here. Everything else matches the
                            ' Vxx call.
                            myfooting.DrawReportPlan(BinaryResources.GetInt(1), g, BinaryResources.GetInt(2120), BinaryResources.GetInt(340), pfs, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(16), BinaryResources.GetInt(1))
                            myreport.addImage(BinaryResources.GetInt(1), myimage)
                        End If
                    Next
                Next

                Return myreport.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Pile group pile cap contour results</summary>
        Public Shared Function PileGroupPileCapMxxcontours(ByRef mystageID As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                ' The structure is the same as the Vxx method. Only the decoded title and caption
                ' strings and the plot selector differ.
                Dim pfs As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(mystageID)
                If pfs.Footings.Count = 0 Then Return Nothing
                Dim myreport As New Reports.XtraReportBuilder
                myreport.addPageBreak()
                Dim titleLabel As XRLabel = myreport.addLine(BinaryResources.GetInt(70), TextDecoder.Decode("", 60288) & pfs.Name, TitleFont)
                titleLabel.Borders = BinaryResources.GetInt(19)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                titleLabel.Width = BinaryResources.GetInt(340)

                Dim lastMemberIndex As Integer = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))

                For Each myfooting As FootingModule.Footing In pfs.Footings
                    For i As Integer = BinaryResources.GetInt(1) To myfooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step 1
                        If pfs.Stages(i).IncludeInReport = True And myfooting.IsActive(i) = True Then


                            myreport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62334) & myfooting.Name & TextDecoder.Decode("", 62012) & pfs.Stages(i).Name, BodyFont)

                            'add image
                            Dim myimage As New System.Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(340))
                            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myimage)
                            g.Clear(System.Drawing.Color.White)
                            ' Resource 17 selects the plot drawn for this method.
                            myfooting.DrawReportPlan(BinaryResources.GetInt(1), g, BinaryResources.GetInt(2120), BinaryResources.GetInt(340), pfs, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(17), BinaryResources.GetInt(1))
                            myreport.addImage(BinaryResources.GetInt(1), myimage)
                        End If
                    Next
                Next

                Return myreport.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Pile group pile cap contour results</summary>
        Public Shared Function PileGroupPileCapMyycontours(ByRef mystageID As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                ' This repeats the pattern of the three methods above, with its own decoded texts.
                Dim pfs As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(mystageID)
                If pfs.Footings.Count = 0 Then Return Nothing
                Dim myreport As New Reports.XtraReportBuilder
                myreport.addPageBreak()
                Dim titleLabel As XRLabel = myreport.addLine(BinaryResources.GetInt(70), TextDecoder.Decode("", 63304) & pfs.Name, TitleFont)
                titleLabel.Borders = BinaryResources.GetInt(19)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                titleLabel.Width = BinaryResources.GetInt(340)

                Dim lastMemberIndex As Integer = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))

                For Each myfooting As FootingModule.Footing In pfs.Footings
                    For i As Integer = BinaryResources.GetInt(1) To myfooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step 1
                        If pfs.Stages(i).IncludeInReport = True And myfooting.IsActive(i) = True Then


                            myreport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62621) & myfooting.Name & TextDecoder.Decode("", 57389) & pfs.Stages(i).Name, BodyFont)

                            'add image
                            Dim myimage As New System.Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(340))
                            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myimage)
                            g.Clear(System.Drawing.Color.White)
                            ' Resource 18 selects the plot drawn for this method.
                            myfooting.DrawReportPlan(BinaryResources.GetInt(1), g, BinaryResources.GetInt(2120), BinaryResources.GetInt(340), pfs, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(18), BinaryResources.GetInt(1))
                            myreport.addImage(BinaryResources.GetInt(1), myimage)
                        End If
                    Next
                Next

                Return myreport.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Pile group individual stage summary</summary>
        Public Shared Function PileGroupPileIndividualStageSummary(ByRef mydesign As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            ' Unlike the contour methods, this takes the DesignSection object directly and adds no
            ' page break or title. It writes text and tables only.
            Try

                Dim myreport As New Reports.XtraReportBuilder


                ' The footing check runs after the builder is created. An empty section still
                ' returns Nothing, and the builder is discarded.
                If mydesign.Footings.Count = 0 Then Return Nothing

                ' The upper bound is GetNumberOfStages itself, and it is included. Each stage
                ' marked IncludeInReport gets two captioned tables for every footing in the
                ' section.
                For mystage As Integer = BinaryResources.GetInt(1) To mydesign.GetNumberOfStages
                    If mydesign.Stages(mystage).IncludeInReport = True Then

                        For Each myfooting As FootingModule.Footing In mydesign.Footings

                            Dim summaryTable As String(,)
                            ' The caption is written even when the table below turns out to be
                            ' Nothing. A stage can therefore show a caption with no table under
                            ' it.
                            myreport.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 59297) & myfooting.Name & TextDecoder.Decode("", 62119) & mydesign.Stages(mystage).Name, BodyFont)

                            ' GeneratePileStageSummary returns a 2-D string array or Nothing. Both
                            ' the stage index and the project info are passed through to it.
                            summaryTable = myfooting.GeneratePileStageSummary(mystage, mydesign.ProjectInfo)
                            If summaryTable IsNot Nothing Then
                                ' The widths array is sized to the table's upper bound on the
                                ' chosen dimension. Every index the loop visits gets the same
                                ' width.
                                Dim lastColumn As Integer = summaryTable.GetUpperBound(BinaryResources.GetInt(1))
                                Dim myerrorwidths(lastColumn) As Integer
                                For column As Integer = BinaryResources.GetInt(1) To lastColumn Step 1
                                    myerrorwidths(column) = BinaryResources.GetInt(295)
                                Next
                                ' The table uses the shared TableFont. The final two arguments
                                ' come from resources 3 and 0.
                                myreport.addTable(BinaryResources.GetInt(1), myerrorwidths, summaryTable, BinaryResources.GetInt(26), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                            End If


                            myreport.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 62919) & myfooting.Name & TextDecoder.Decode("", 62119) & mydesign.Stages(mystage).Name, BodyFont)

                            ' The summaryTable variable is reused for the group-factor table. The
                            ' first table has already been handed to addTable, so the reuse does
                            ' not disturb it.
                            summaryTable = myfooting.GeneratePileStageGroupFactorSummary(mystage, mydesign.ProjectInfo)
                            If summaryTable IsNot Nothing Then
                                Dim lastColumn As Integer = summaryTable.GetUpperBound(BinaryResources.GetInt(1))
                                Dim myerrorwidths(lastColumn) As Integer
                                For column As Integer = BinaryResources.GetInt(1) To lastColumn Step 1
                                    ' This table uses width resource 45, while the stage summary
                                    ' above uses 295.
                                    myerrorwidths(column) = BinaryResources.GetInt(45)
                                Next
                                myreport.addTable(BinaryResources.GetInt(1), myerrorwidths, summaryTable, BinaryResources.GetInt(26), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                            End If


                        Next

                    End If
                Next

                Return myreport.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Generate pile critical summary</summary>
        Public Shared Function PileGroupPileCriticalSummary(ByRef mydesign As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim myreport As New Reports.XtraReportBuilder


                If mydesign.Footings.Count = 0 Then Return Nothing


                ' There is no stage loop here. Each footing gives a single critical-summary table
                ' built from the project info alone.
                For Each myfooting As FootingModule.Footing In mydesign.Footings
                    Dim criticalTable As String(,)
                    myreport.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 61672) & myfooting.Name, BodyFont)
                    criticalTable = myfooting.GeneratePileCriticalSummary(mydesign.ProjectInfo)
                    If criticalTable IsNot Nothing Then
                        Dim lastColumn As Integer = criticalTable.GetUpperBound(BinaryResources.GetInt(1))
                        Dim myerrorwidths(lastColumn) As Integer
                        For column As Integer = BinaryResources.GetInt(1) To lastColumn Step 1
                            myerrorwidths(column) = BinaryResources.GetInt(295)
                        Next
                        ' The sixth argument comes from resource 0, where the stage tables in the
                        ' previous method pass resource 3.
                        myreport.addTable(BinaryResources.GetInt(1), myerrorwidths, criticalTable, BinaryResources.GetInt(26), TableFont, BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)
                    End If

                Next


                Return myreport.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
