Partial Module CptAnalysis
    ''' <summary>
    ''' Folder prefix for the default export path; the decoded file name is appended by plain
    ''' concatenation, with no separator added.
    ''' </summary>
    Public ExportDirectory As String
    Public UseLegacyFormat As Boolean = True
    ''' <summary>
    ''' Native export routine declared with ANSI string marshalling; the path and text are passed by
    ''' reference, and the flag is passed by value.
    ''' </summary>
    Private Declare Ansi Sub ExportCPTLog Lib "geologismiki.dll" (ByRef path As String, ByRef str As String, ByVal kml As Boolean)
    ''' <summary>
    ''' Prefix for message box titles in the single-stage branches of ImportFile.
    ''' </summary>
    Private DialogTitle As String = TextDecoder.Decode("", 61906)

    Partial Public Class CptImporter

        Sub New()
        End Sub
        ''' <summary>
        ''' Chooses a target file, writes it through ExportCPTLog, then calls ReadXMLcpt on that
        ''' same file to fill lcptl, and shows each sounding's name and sample count. The result is
        ''' True only when the end is reached; a cancelled dialog or an exception leaves it False.
        ''' </summary>
        Public Function ImportFile(ByRef lcptl As List(Of CptSounding), ByRef Stratigraphy_Settings As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim exportText As String
            Try
                Dim saveDialog As New SaveFileDialog
                Dim fileName As String = TextDecoder.Decode("", 62180)
                ' A StageCount of 1 picks one set of prompts and titles and any other value picks
                ' the other set; the steps are the same in both branches.
                If UnitConversions.StageCount = 1 Then
                    If MsgBox(TextDecoder.Decode("", 60625), MsgBoxStyle.YesNo, DialogTitle + TextDecoder.Decode("", 60572)) = MsgBoxResult.Yes Then
                        saveDialog.Filter = TextDecoder.Decode("", 62842)
                        saveDialog.AddExtension = True
                        Dim result As DialogResult = saveDialog.ShowDialog()
                        ' Exit Try skips the export, the read and the summary, so the function
                        ' returns its default of False.
                        If result <> DialogResult.OK Then Exit Try
                        fileName = saveDialog.FileName
                    Else
                        fileName = ExportDirectory + TextDecoder.Decode("", 58656)
                    End If
                Else
                    If MsgBox(TextDecoder.Decode("", 57347), MsgBoxStyle.YesNo, TextDecoder.Decode("", 59773)) = MsgBoxResult.Yes Then
                        saveDialog.Filter = TextDecoder.Decode("", 62842)
                        saveDialog.AddExtension = True
                        Dim result As DialogResult = saveDialog.ShowDialog()
                        If result <> DialogResult.OK Then Exit Try
                        fileName = saveDialog.FileName
                    Else
                        fileName = ExportDirectory + TextDecoder.Decode("", 58656)
                    End If
                End If

                ' A failure inside the native export is swallowed, so reading still goes ahead on
                ' whatever file is at fileName.
                Try
                    ExportCPTLog(fileName, exportText, True)
                Catch ex As Exception

                End Try


                Dim message As String
                ' The message is built from three decoded pieces and then used as the yes/no
                ' question whose answer is passed to ReadXMLcpt.
                If UnitConversions.StageCount = 1 Then
                    message = TextDecoder.Decode("", 59510)
                    message += TextDecoder.Decode("", 59746)
                    message += TextDecoder.Decode("", 62013)
                Else
                    message = TextDecoder.Decode("", 59820)
                    message += TextDecoder.Decode("", 58710)
                    message += TextDecoder.Decode("", 62782)
                End If
                If UnitConversions.StageCount = 1 Then
                    If MsgBox(message, MsgBoxStyle.YesNo, DialogTitle + TextDecoder.Decode("", 60572)) = MsgBoxResult.Yes Then
                        ' The user's Yes becomes True as the third argument of ReadXMLcpt, and No
                        ' becomes False.
                        Call ReadXMLcpt(fileName, lcptl, True, Stratigraphy_Settings)
                    Else
                        Call ReadXMLcpt(fileName, lcptl, False, Stratigraphy_Settings)
                    End If
                Else
                    If MsgBox(message, MsgBoxStyle.YesNo, TextDecoder.Decode("", 60189)) = MsgBoxResult.Yes Then
                        Call ReadXMLcpt(fileName, lcptl, True, Stratigraphy_Settings)
                    Else
                        Call ReadXMLcpt(fileName, lcptl, False, Stratigraphy_Settings)
                    End If
                End If
                If UnitConversions.StageCount = 1 Then
                    message = TextDecoder.Decode("", 58712)
                Else
                    message = TextDecoder.Decode("", 60770)
                End If
                ' One line is appended per sounding in lcptl after the read, giving its name and
                ' its Number_of_Samples.
                For Each cpt In lcptl
                    If UnitConversions.StageCount = 1 Then
                        message += cpt.Name + TextDecoder.Decode("", 63647) + CStr(cpt.Number_of_Samples) + TextDecoder.Decode("", 62732)
                    Else
                        message += cpt.Name + TextDecoder.Decode("", 57794) + CStr(cpt.Number_of_Samples) + TextDecoder.Decode("", 62732)
                    End If
                Next
                MsgBox(message)
                ImportFile = True
            Catch ex As Exception
                ' Any exception is shown in full text and the function returns False.
                MsgBox(ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Imports Cpt Log from Geoanalysis xml file
        ''' </summary>
        Public Shared Sub ImportCptFromGeo(ByRef lxmlNode As Xml.XmlNode, ByRef lcptl As List(Of CptSounding), ByRef cptcount As Integer)
            ' Only direct children whose LocalName is GEOLOGIA produce soundings, so a namespace
            ' prefix is ignored; all other children are skipped.
            For Each el As Xml.XmlNode In lxmlNode.ChildNodes()
                Dim elName As String = el.LocalName
                Select Case elName
                    Case "GEOLOGIA"
                        ' The CptSounding constructor stores CStr(cptcount) in Units; cptcount
                        ' itself is not changed here.
                        Dim lcpt As New CptSounding(cptcount)
                        lcpt.ReadFromXML(el)  'Process geoanalysis file
                        lcptl.Add(lcpt)
                End Select
            Next
        End Sub


    End Class
    ''' <summary>
    ''' Reads soundings from Ld starting at cursor i_kar, which GetTextToCharNew advances. It reads
    ''' the layout CPTToString writes: a leading token that is discarded, the last index, one block
    ''' per sounding and a trailing token.
    ''' </summary>
    Public Sub CPTFromString(ByRef Ld As String, ByRef lcptl As List(Of CptSounding), ByRef path As String, ByRef Pslow As Double, ByRef i_kar As Integer)
        Dim num_of_CptLogs As Integer
        UnitConversions.GetTextToCharNew(Ld, i_kar)
        num_of_CptLogs = UnitConversions.GetTextToCharNew(Ld, i_kar)
        ' Any previous contents of lcptl are discarded before refilling.
        lcptl.Clear()
        If num_of_CptLogs >= 0 Then
            ' The stored value is the last index, not the count, so the loop runs inclusively: a
            ' stored 2 reads soundings 0, 1 and 2, and a stored -1 reads none.
            For i As Integer = 0 To num_of_CptLogs
                Dim newi As New CptSounding(1)
                newi.FromString(Ld, i_kar, path, Pslow)
                lcptl.Add(newi)
            Next
        Else
            Try
                lcptl.Clear()
            Catch ex As Exception
            End Try
        End If
        ' Consumes the trailing token so i_kar ends just past this block for the next reader.
        Call UnitConversions.GetTextToCharNew(Ld, i_kar)
    End Sub
    ''' <summary>
    ''' Builds the text with the function name as accumulator, which concatenates as an empty string
    ''' at first: a decoded header, the last index with a separator, each sounding's own ToString
    ''' output, then a decoded trailer.
    ''' </summary>
    Public Function CPTToString(ByRef lcptl As List(Of CptSounding), ByRef ldout As String, Pslow As Double) As String
        CPTToString += TextDecoder.Decode("", 60599)
        Dim num_of_CptLogs As Integer
        Try
            ' With 3 soundings this stores 2; a Nothing list throws here and is recorded as -1, so
            ' no sounding blocks are written.
            num_of_CptLogs = lcptl.Count - 1
        Catch ex As Exception
            num_of_CptLogs = -1
        End Try
        CPTToString += CStr(num_of_CptLogs) + TextDecoder.Decode("", 60926)
        Dim ldcpt As String
        If num_of_CptLogs >= 0 Then
            For ncpt As Integer = 0 To num_of_CptLogs
                ldcpt = lcptl(ncpt).ToString(ldout, Pslow)
                CPTToString += ldcpt
            Next
        End If
        CPTToString += TextDecoder.Decode("", 59721)
    End Function
End Module
