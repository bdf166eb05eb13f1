' This partial form class holds the program entry point and the setup around the main window. Main
' turns the first command-line argument into a full path, using an empty string when there is none
' or it is not a valid path, and builds the form with it. Helper methods copy bundled resources
' into working folders: the default project file, the OpenSees executable and redistributables,
' and the 3D font files. The closing handler asks whether to save or quit, copies a saved project,
' and disconnects a cloud session when one is marked as active.
Imports System.Numerics
Imports System.Net.Mail
Imports MathNet.Numerics
Imports Microsoft.Win32
Imports netDxf
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.GLControl
Imports OpenTK
Imports ZedGraph
Imports Newtonsoft.Json
Imports System.Text.Json
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Elegant.Ui
Imports DevExpress.XtraReports.UI
Imports System.Xml.Serialization
Imports DevExpress.XtraPrinting.Native
Imports DeepEx
Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    <STAThread>
    Public Shared Sub Main(ByVal Args() As String)

        Try
            ' The assignment is wrapped so that any exception from the licenser is ignored and
            ' startup continues.
            Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-RIBBON-LICENSE-KEY"
        Catch ex As Exception

        End Try

        Dim FileOpened As String

        Try
            ' With no arguments, Args(0) throws an index exception, and FileInfo throws on a
            ' malformed path; both fall through to the empty-path case.
            FileOpened = New System.IO.FileInfo(Args(0)).FullName.ToString
        Catch ex As Exception
            FileOpened = ""
        End Try

        Try
            ' Any exception thrown while the form is built is shown in full in an error box rather
            ' than ending the process unhandled.
            Dim MainForm = New FRM_Main(FileOpened)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "System Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub CopyOpenDefaultFile()

        ' The default project lives in the folder held in UnitConversions.MaterialName.
        Dim DefaultProjectPath = UnitConversions.MaterialName + "\def.cblx"
        Dim SourceFile As String

        ' A missing default is first copied from Resources, so later runs find and open the copy
        ' rather than the bundled file.
        If My.Computer.FileSystem.FileExists(DefaultProjectPath) = False Then
            Try
                SourceFile = UnitConversions.ProjectFolder + "\Resources\def.cblx"
                My.Computer.FileSystem.CopyFile(SourceFile, DefaultProjectPath)
                SourceFile = DefaultProjectPath
            Catch ex As Exception

            End Try
        Else
            SourceFile = DefaultProjectPath
        End If

        OpenAFile(SourceFile)


    End Sub

    Private Sub Me_Close(ByVal a As Object, ByVal b As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            Dim MsgTxt As String
            Dim MsgTtl As String
            Dim Msg As Integer

            ' A nonzero stage count offers to save; otherwise the user is only asked to confirm
            ' quitting. Both prompts use Yes/No/Cancel.
            If UnitConversions.StageCount <> 0 Then
                MsgTxt = "Would you like to save project before exiting DeepEX?"
                MsgTtl = "Save project..."
                MsgTxt += vbNewLine
            Else
                MsgTxt = "Would you really like to quit DeepEX?"
                MsgTtl = "Quit DeepEX..."
                MsgTxt += vbNewLine
            End If


            Msg = MsgBox(MsgTxt, MsgBoxStyle.YesNoCancel, MsgTtl)

            If Msg = vbYes Then

                SaveProject()

                ' This takes the text after the last backslash. For "C:\p\a.cblx", LastIndex is 4
                ' and Substring(5, 6) gives "a.cblx". With no backslash, LastIndex is -1 and the
                ' whole path is kept.
                Dim LastIndex As Integer = SummaryTableBuilder.ProjectFilePath.LastIndexOf("\")
                Dim FileName As String = SummaryTableBuilder.ProjectFilePath.Substring(LastIndex + 1, SummaryTableBuilder.ProjectFilePath.Length - LastIndex - 1)

                ' TitleText is joined directly in front of the file name, so any folder separator
                ' must already be part of TitleText.
                FileName = UnitConversions.TitleText + FileName
                ' If this copy throws, the empty Catch is reached and the cloud disconnect below
                ' is skipped.
                My.Computer.FileSystem.CopyFile(SummaryTableBuilder.ProjectFilePath, FileName)

            ElseIf Msg = vbCancel Then
                ' Setting Cancel keeps the form open. The cloud check below still runs after this
                ' answer.
                b.Cancel = 1
            End If


            ' VB's And evaluates both conditions. A disconnect happens only when the flag is 2 and
            ' the project value exceeds 1.
            If CloudModule.CLD.Cloud_Flag = 2 And CloudModule.CLD.Cloud_Project > 1 Then
                CloudModule.CLD.MailClient.Disconnect(CloudModule.CLD.olApp, CloudModule.CLD.SimulationName, CloudModule.CLD.SimulationID)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ResetProject()

        SteelCodes.Set_SteelDesign_Codes(SteelCodes.CodeRecords)

    End Sub
    ''' <summary>
    ''' The answer depends only on whether the 64-bit steel design DLL is present in bin, not on the
    ''' bitness of the running process.
    ''' </summary>
    Private Function Is64bit() As Boolean
        Is64bit = False
        If My.Computer.FileSystem.FileExists(UnitConversions.ProjectFolder + "\bin\FEMSteelDesign64.dll") = True Then
            Is64bit = True
        End If

    End Function
    Private Sub CopyApropriateOpenSeesToTemp()

        Try
            Dim SimpleOpenSees = UnitConversions.OpensPathTemp + "\OpenSees.exe"
            Dim Is64 As Boolean = Is64bit()

            Dim OpenSees64Bit = UnitConversions.ProjectFolder + "\Resources\OpenSees\OpenSees64bit.exe"
            Dim OpenSees32Bit = UnitConversions.ProjectFolder + "\Resources\OpenSees\OpenSees32bit.exe"
            Dim WhatOpenSees = If(Is64, OpenSees64Bit, OpenSees32Bit)

            ' The copy is named OpenSees.exe regardless of variant. An existing copy is replaced
            ' only when its size differs from the chosen source, so a same-size file is kept.
            If My.Computer.FileSystem.FileExists(SimpleOpenSees) = False Then
                My.Computer.FileSystem.CopyFile(WhatOpenSees, SimpleOpenSees)
            Else
                Dim fi As New System.IO.FileInfo(SimpleOpenSees)
                Dim fi2 As New System.IO.FileInfo(WhatOpenSees)
                If fi.Length <> fi2.Length Then
                    My.Computer.FileSystem.DeleteFile(SimpleOpenSees)
                    My.Computer.FileSystem.CopyFile(WhatOpenSees, SimpleOpenSees)
                End If
            End If
            Dim VCRedist100 As String = UnitConversions.ProjectFolder + "\Resources\vcredist_x64_2010.exe"
            Dim VCRedist90 As String = UnitConversions.ProjectFolder + "\Resources\vcredist_x86_2008.exe"
            Dim NameVCRedist10 As String = UnitConversions.OpensPathTemp + "\vcredist_x64_2010.exe"
            Dim NameVCRedist9 As String = UnitConversions.OpensPathTemp + "\vcredist_x86_2008.exe"

            ' The redistributables are copied only when absent and are never refreshed.
            If My.Computer.FileSystem.FileExists(NameVCRedist10) = False Then
                My.Computer.FileSystem.CopyFile(VCRedist100, NameVCRedist10)
            End If
            If My.Computer.FileSystem.FileExists(NameVCRedist9) = False Then
                My.Computer.FileSystem.CopyFile(VCRedist90, NameVCRedist9)
            End If

        Catch ex As Exception

            ' Any failure in these copies shows the full exception text to the user.
            MsgBox(ex.ToString)
        End Try
    End Sub
Public Sub CopyGraphics3DfontAndCreateDir()

        Try
            ' The result folder is named from UnitConversions.FileNameZ inside the documents
            ' folder, with a trailing backslash so file names can be appended directly.
            Dim ResultFolder = FileUtilities.GetDeepEXDocumentsFolder() + "\" + UnitConversions.FileNameZ + "\"

            FileUtilities.NumberedLog.WriteMSG("Creating result folder: " + ResultFolder)
            If My.Computer.FileSystem.DirectoryExists(ResultFolder) = False Then
                My.Computer.FileSystem.CreateDirectory(ResultFolder)
            End If

            ' GetFiles lists only the top level of 3Dfonts. Each font is copied only when the
            ' result folder lacks it, so existing files are never overwritten.
            Dim FontsListStrings = My.Computer.FileSystem.GetFiles(UnitConversions.ProjectFolder + "\Resources\3Dfonts").ToList


            If FontsListStrings IsNot Nothing Then
                For Each FontFromResource As String In FontsListStrings
                    Dim IndexLastSlash As Integer = FontFromResource.LastIndexOf("\")
                    Dim FileFont As String = ResultFolder + FontFromResource.Substring(IndexLastSlash + 1, FontFromResource.Length - IndexLastSlash - 1)
                    If My.Computer.FileSystem.FileExists(FileFont) = False Then
                        Dim SourceFilePath As String = FontFromResource
                        Dim DestinationFilePath As String = FileFont
                        My.Computer.FileSystem.CopyFile(SourceFilePath, DestinationFilePath)
                    End If

                Next
            End If
        Catch ex As Exception

        End Try

    End Sub



End Class
