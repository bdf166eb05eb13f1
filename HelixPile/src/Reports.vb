' Holds localized report strings and exports reports to Word. initializeStrings loads a language
' XML file and stores its ReportStrings node, which the lstr overloads then query. Lookups return
' an empty string on any failure, including before initialization. exportToWord renders the
' report, exports each page to its own temporary RTF file, and appends each one to a new Word
' document before saving it.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports Microsoft.Office.Interop

Partial Module Reports
    Public xmlPath As String = Application.StartupPath & "\temp_xml\"

    Public strings As Xml.XmlNode = Nothing
    Public sectionsStrings As Xml.XmlNode = Nothing
    Public useInfoRectInSketches As Boolean = True
    Public useInfoRectInGraphs As Boolean = True


    ''' <summary>
    ''' The id is evaluated as an XPath relative to strings. A null node, a missing match or a bad
    ''' expression all fall into the catch and give "".
    ''' </summary>
    Public Function lstr(ByRef id As String) As String
        Try
            Return strings.SelectSingleNode(id).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The element name is built from the number, so 5 looks up "Str5".
    ''' </summary>
    Public Function lstr(ByRef id As Integer) As String
        Try
            Return strings.SelectSingleNode("Str" & id).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Возвращает строки из раздела Sections
    ''' </summary>
    Public Function sstr(ByRef id As Integer) As String
        Try
            ' The lookup runs against sectionsStrings. While that node is Nothing, the call fails
            ' and returns "".
            Return sectionsStrings.SelectSingleNode("Sec" & id).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private initialized As Boolean = False

    Public Sub initializeStrings()
        Dim filePath = Application.StartupPath
        Try
            ' This cuts the path just after "DEEP", so "C:\a\DEEP\bin" becomes "C:\a\DEEP". A
            ' match at index 0, or no match at all, leaves the path as it is.
            Dim i = filePath.LastIndexOf("DEEP")
            If i > 0 Then filePath = filePath.Remove(i + 4)
        Catch ex As Exception

        End Try
        Dim xml As New Xml.XmlDataDocument()
        ' Load errors are not caught here, so they reach the caller.
        xml.Load(filePath & "\Language\" & CurrentLanguage.name & "Report.xml")
        strings = xml.SelectSingleNode("Language").SelectSingleNode("ReportStrings")
    End Sub
    Public Sub initlialize()
        Try
            SubReport.initialize()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Экспорт документа в MS Word
    ''' </summary>
    ''' <param name="Report">Экземпляр объекта, производного от IReport, который будет экспортирован</param>
    ''' <param name="fileName">Имя экспортиррованого файла</param>
    ''' <returns>Возвращает истину в случае успешного экспорта</returns>
    Public Function exportToWord(ByRef report As XtraReport, ByRef fileName As String) As Boolean

        If report Is Nothing Then Return False

        Dim app As Word.Application = Nothing
        Try
            report.ExportOptions.Rtf.ExportMode = RtfExportMode.SingleFilePageByPage
            report.CreateDocument()

            app = New Word.Application
            Dim docs As Word.Documents = app.Documents
            Dim doc As Word.Document = docs.Add()

            For i = 0 To report.Pages.Count - 1

                ' Each page is placed in a fresh one-band report so it can be exported on its own
                ' to a temporary file named with its page index.
                Dim report2 As New XtraReport
                Dim rhb As New ReportHeaderBand()
                report2.ExportOptions.Rtf.ExportMode = RtfExportMode.SingleFilePageByPage
                report2.Bands.Add(rhb)
                report2.CreateDocument()
                report2.Pages.Add(report.Pages(i))
                report2.PrintingSystem.ContinuousPageNumbering = True
                Dim tmpFileName = fileName & i.ToString & "_tmp.rtf"
                report2.ExportToRtf(tmpFileName)
                Dim rng As Word.Range = doc.Content
                ' Collapsing to the end makes each page land after the ones already inserted.
                rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                rng.InsertFile(tmpFileName)
                File.Delete(tmpFileName)
            Next

            doc.SaveAs(fileName)
            app.Quit()

            Return True
        Catch ex As Exception
            If app IsNot Nothing Then
                Try
                    ' This quits without saving so a failed export does not leave Word running.
                    app.Quit(Word.WdSaveOptions.wdDoNotSaveChanges)
                Catch
                End Try
            End If
            Return False
        End Try
    End Function

End Module
