Imports System.ComponentModel
Imports System.IO
Imports Clipper2Lib
Imports Newtonsoft.Json
Imports Triangle.Geometry
Imports GeometryLib
Imports OpenTK
Imports ZedGraph
Imports GeometryLib.SolidsListsModule
Imports GeometryLib.xID

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form
    ' GeneralInfo.UnitSystem of a project in SI (metres), as the borehole import numbers it
    Private Enum enumDisplayUnitType As Integer
        ''' <summary>
        ''' This is the only member. CorrectMetricPilotTests compares it with both
        ''' GeneralInfo.UnitSystem and the consistency check argument.
        ''' </summary>
        Metric = 2
    End Enum

    ''' <summary>
    ''' The timer's Enabled and Interval are set in btnSettings_Click after the settings dialog.
    ''' </summary>
    Public WithEvents autosaveTimer As System.Windows.Forms.Timer


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' _components is disposed only on an explicit Dispose. The base Dispose runs in
            ' Finally even if that throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub CorrectMetricPilotTests()
        Dim SelectedPath As String = ""
        Using fb As New FolderBrowserDialog()

            fb.Description = "XML Dosyalarının bulunduğu ana klasörü seçin"
            fb.ShowNewFolderButton = True
            If fb.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            SelectedPath = fb.SelectedPath

        End Using

        ' Only XML files directly in the chosen folder are processed; subfolders are not searched.
        ' Each file is opened into the shared CountryLookup.Project3D before it is checked.
        Dim xmlFiles As String() = Directory.GetFiles(SelectedPath, "*.xml", SearchOption.TopDirectoryOnly)
        Dim modlist As New List(Of String)
        For Each filePath As String In xmlFiles
            OpenAFile(filePath)
            UnitConversions.Wait(2000)
            ' A file is rewritten only when its project is metric and the consistency check
            ' returns True. All other files are left untouched.
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = enumDisplayUnitType.Metric Then
                If CountryLookup.Project3D.CheckPileSectionsForStrengthConsistencyMetric(enumDisplayUnitType.Metric) Then
                    modlist.Add(filePath)
                    ' The project is saved back over the same path it was opened from, and the
                    ' path is counted for the final message.
                    SummaryTableBuilder.SaveXMLFileProject(filePath)
                    UnitConversions.Wait(2000)
                End If
            End If
        Next
        ' The message appears only when at least one file was rewritten.
        If modlist.Count > 0 Then
            MsgBox(modlist.Count & " Pile Datası Modify Edildi!", vbOKOnly, AppTitle)
        End If
    End Sub
    Private Sub BTN_PILOT_FIX_OLD_METRIC_Click(sender As Object, e As EventArgs) Handles PilotFixOldMetricButton.Click
        CorrectMetricPilotTests()
    End Sub


    Private Sub SPLT_AI_CHAT_ButtonClick(sender As Object, e As EventArgs) Handles AiChatSplitButton.ButtonClick
        Dim frm As New FRM_AI_CHAT()
        Activate()
    End Sub

    Private Sub BTN_PilePlugging_Click(sender As Object, e As EventArgs) Handles PilePluggingButton.Click
        Try
            ' curitem and curx are both looked up through SelectedLoadCase. Any exception in this
            ' handler is caught and ignored, so nothing is refreshed in that case.
            Dim curitem = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim curx = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            Dim frm As New FRM_PilePlugging(curitem, curx)
            ' When GetVals returns False, the handler exits before links are re-examined and
            ' before the views are refreshed.
            If frm.GetVals = False Then Exit Sub

            SummaryTableBuilder.ExamineAllLinks(curitem, CountryLookup.Project3D.DesignSections)
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_Workshops_Click(sender As Object, e As EventArgs) Handles WorkshopsButton.Click
        Try
            Dim psi As New ProcessStartInfo()
            psi.FileName = "https://www.workshops.example/"
            psi.UseShellExecute = True
            ' If the shell launch throws, a second attempt hands the same address to explorer. An
            ' error box appears only if that second attempt also fails.
            Process.Start(psi)
        Catch ex As Exception
            ' If both methods fail, show an error message 
            Try
                Process.Start("explorer", "https://www.workshops.example/")
            Catch ex2 As Exception
                MessageBox.Show("Unable to open the URL: " & ex2.Message)
            End Try
        End Try
    End Sub

    Private Sub BTN_ImportSoils_Click(sender As Object, e As EventArgs) Handles ImportSoilsButton.Click
        Dim f1 As New OpenFileDialog
        f1.Filter = "HelixPile XML File|*.xml"
        ' When ShowWarnings is True, the filter is replaced by an alternative description text;
        ' the *.xml pattern is unchanged.
        If UnitConversions.ShowWarnings = True Then
            f1.Filter = "HelixPile XML Database File|*.xml"
        End If
        If f1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim str1 As String = f1.FileName
            If str1 <> "" Then
                Try
                    Dim UserEng As Boolean = True
                    Dim mes As String = "Import Soils: By Default Soils will be imported from selected HelixPile database unless you select other option . Do you want to use only soils defined in selected database?"
                    ' Answering No to either prompt clears the matching flag, so soils and borings
                    ' can be imported independently.
                    If MsgBox(mes, vbYesNo, AppTitle) = MsgBoxResult.No Then UserEng = False
                    Dim UsersBoring As Boolean = True
                    If MsgBox("Import Borings: By Default Boring Data will be imported from selected HelixPile database unless you select other option . Do You want to Import Borings?", vbYesNo, AppTitle) = MsgBoxResult.No Then UsersBoring = False
                    ' Errors from the import or the boring list update are caught and ignored. The
                    ' views are refreshed afterwards either way.
                    GetSoilsAndBoringsFromXML(str1, CountryLookup.Project3D, UserEng, UsersBoring)
                    Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)
                    ShowNews = True
                Catch ex As Exception

                End Try
                refreshViews()
                Refresh()

            End If

        End If
    End Sub
End Class
