Imports DevExpress.XtraReports.UI

Partial Module ReportModule

    Public BasePath As String = Application.StartupPath & "\StringLibrary.xml"
    ''' <summary>
    ''' ConfigNode is read by the three Select functions below. While it is Nothing, each lookup
    ''' throws inside its Try and returns "".
    ''' </summary>
    Public ConfigNode As Xml.XmlNode = Nothing
    Public SecondaryConfigNode As Xml.XmlNode = Nothing
    Public FirstStartupFlag As Boolean = True
    Public IncludeDetailBands As Boolean = True
    ''' <summary>
    ''' Built once at module load by reading the image from a new FRM_Reports instance.
    ''' </summary>
    Public LogoImage As Drawing.Bitmap = New Drawing.Bitmap(New HelixPile.FRM_Reports().imgReportLogo.Image)
    Private _startupFlag As Boolean = False

    ''' <summary>
    ''' Returns the inner text of the child element of ConfigNode with the given name. A missing
    ''' element or an unset ConfigNode gives "".
    ''' </summary>
    Public Function SelectConfigText(ByRef nodeName As String) As String
        Try
            Return ConfigNode.SelectSingleNode(nodeName).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Child element names are "L" plus the index, so index 3 reads element L3.
    ''' </summary>
    Public Function SelectConfigTextByIndex(ByRef index As Integer) As String
        Try
            Return ConfigNode.SelectSingleNode("L" & index).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Works like the L lookup on SecondaryConfigNode with an "S" prefix, so index 3 reads S3.
    ''' </summary>
    Public Function SelectSecondaryConfigText(ByRef index As Integer) As String
        Try
            Return SecondaryConfigNode.SelectSingleNode("S" & index).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Sub initializeStrings()
        Dim startPath As String = Application.StartupPath
        Try
            ' A result of -1 (no backslash) or 0 skips trimming. Any error during trimming keeps
            ' the full startup path.
            Dim t As Integer = startPath.LastIndexOf("\")
            If t > 0 Then startPath = startPath.Remove(t + BinaryResources.GetInt(15))
        Catch : End Try

        Dim doc As New Xml.XmlDataDocument
        ' Load errors are not caught here and pass to the caller.
        doc.Load(startPath & TextDecoder.Decode("", 61502) & UnitConversions.ActiveModel.name & TextDecoder.Decode("", 58025))

        ' If either element is missing, SelectSingleNode returns Nothing and the chained call
        ' throws to the caller.
        ConfigNode = doc.SelectSingleNode("Language").SelectSingleNode("English")
    End Sub


    Public Sub initlialize()
        Try
            ' Any exception from ReportBuilder.initialize is ignored.
            ReportBuilder.initialize()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each page goes into its own temporary report, is exported to RTF, appended to one Word
    ''' document, and deleted. Returns False for a Nothing report or any exception.
    ''' </summary>
    Public Function exportToWord(ByRef report As DevExpress.XtraReports.UI.XtraReport, ByRef fileName As String) As Boolean
        If report Is Nothing Then Return False
        Dim x As Microsoft.Office.Interop.Word.Application = Nothing
        Try

            'https://www.devexpress.com/Support/Center/p/Q516108

            report.ExportOptions.Rtf.ExportMode = 1
            report.CreateDocument()
            x = New Microsoft.Office.Interop.Word.ApplicationClass
            Dim w As Microsoft.Office.Interop.Word.Document = x.Documents.Add()

            For pagec = 0 To report.Pages.Count - 1
                Dim r As New DevExpress.XtraReports.UI.XtraReport
                Dim s As New DevExpress.XtraReports.UI.ReportHeaderBand

                r.ExportOptions.Rtf.ExportMode = 1

                r.Bands.Add(s)
                r.CreateDocument()

                r.Pages.Add(report.Pages.Item(pagec))
                r.PrintingSystem.ContinuousPageNumbering = True

                ' Temporary names add the page index, so fileName "out.doc" and page 2 give
                ' "out.doc2.rtf".
                Dim rtfFile As String = fileName & pagec.ToString & ".rtf"
                r.ExportToRtf(rtfFile)
                Dim rng As Microsoft.Office.Interop.Word.Range = w.Content
                ' Collapsing to the end makes InsertFile append after earlier pages instead of
                ' replacing them.
                rng.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
                rng.InsertFile(rtfFile)

                System.IO.File.Delete(rtfFile)

            Next

            w.SaveAs(fileName)
            x.Quit()

            Return True
        Catch ex As Exception
            ' On failure Word closes without saving, and errors from Quit are ignored.
            If x IsNot Nothing Then
                Try
                    x.Quit(Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)
                Catch
                End Try
            End If
            Return False
        End Try

    End Function


End Module
