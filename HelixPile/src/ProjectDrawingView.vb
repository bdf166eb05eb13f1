' Connects a DrawingProject to a picture box through the base drawing UI and gives it a context
' menu. The menu's commands zoom to the drawing extents, toggle the layer panel, start a command,
' save a viewport as a bitmap, export DXF, or copy polylines read from a DXF file to the clipboard
' as text. The two-argument constructor supplies Project and CommandManager, which the menu
' handler and status bar rely on. Initialize or initNoMenu then attaches the canvas and sets the
' scale that updateStatusBar uses to turn mouse positions into drawing coordinates.
Imports HelixPile.ObbeNia

Imports netDxf.Entities

Friend Class ProjectDrawingView
    Inherits baseclassDrawingUI

    Friend ProjectName As String

    ''' <summary>The folder of the project this view draws, as its drawing project gives it.</summary>
    Friend ReadOnly Property t As String
        Get
            ' CType throws InvalidCastException if Project holds an object that is not a
            ' DrawingProject.
            Return CType(Project, DrawingProject).getParentDirectory()
        End Get
    End Property
    Friend StatusLabel As ToolStripStatusLabel

    Public Sub New()

    End Sub

    Public Sub New(ByVal proj As DrawingProject, ByVal docName As String)
        Me.Project = proj
        Me.ProjectName = docName
        ' The command handler receives both the project and this view; the parameterless
        ' constructor sets neither CommandManager nor Project here.
        CommandManager = New CommandHandler2(proj, Me)
    End Sub

    Friend Overrides Sub Initialize(ByVal box As System.Windows.Forms.PictureBox)
        MyBase.Initialize(box)
        ContextMenu = New ContextMenuBuilder()

        'Setup the context menus:
        Dim pp(BinaryResources.GetInt(17) - 1, BinaryResources.GetInt(15) - 1) As String
        pp(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62128)
        pp(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59716)
        pp(BinaryResources.GetInt(1), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63685)
        pp(BinaryResources.GetInt(1), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)
        pp(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58040)
        pp(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58314)
        pp(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60519)
        pp(BinaryResources.GetInt(0), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)
        pp(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59079)
        pp(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61805)
        pp(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60519)
        pp(BinaryResources.GetInt(3), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)
        pp(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58608)
        pp(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61979)
        pp(BinaryResources.GetInt(2), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60519)
        pp(BinaryResources.GetInt(2), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)
        pp(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57857)
        pp(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62437)
        pp(BinaryResources.GetInt(15), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63685)
        pp(BinaryResources.GetInt(15), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)
        pp(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58110)
        pp(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58836)
        pp(BinaryResources.GetInt(16), BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60519)
        pp(BinaryResources.GetInt(16), BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59556)

        ' The lambda is the callback the menu invokes; contextMenuHandler then asks the menu which
        ' command was picked.
        ContextMenu.initContextMenu(Sub() Me.contextMenuHandler(), pp)
        ' Precision is the factor that updateStatusBar divides by to turn pixel offsets into
        ' drawing units.
        ViewState.Precision = BinaryResources.GetDouble(9)
    End Sub

    'GIVES ABILITY TO INIT WITHOUT MENU WHICH ALLOWS USE AS SUBMODULE WITH PANELS OF ITS OWN
    Friend Sub initNoMenu(ByVal box As PictureBox)
        MyBase.Initialize(box)
        ' Uses the same Precision as Initialize, so status coordinates agree, but builds no
        ' context menu.
        ViewState.Precision = BinaryResources.GetDouble(9)
    End Sub

    Friend Overrides Sub contextMenuHandler()
        ' The command text is compared with each entry in turn; text that matches none of them
        ' does nothing.
        Dim aa As String = ContextMenu.getMenuCommand()

        If aa = TextDecoder.Decode("", 58188) Then
            zoomToExtend(getProject.getDrawingBoundBox, BinaryResources.GetDouble(85))
            updateView()

        ElseIf aa = TextDecoder.Decode("", 59105) Then
            toggleLayerPanel()

        ElseIf aa = TextDecoder.Decode("", 63093) Then
            CommandManager.initCommand(BinaryResources.GetInt(1381))

        ElseIf aa = TextDecoder.Decode("", 58224) Then
            Dim m As SaveFileDialog
            m = New SaveFileDialog
            m.Filter = TextDecoder.Decode("", 63041)
            ' Cancelling skips the export; otherwise one named viewport is written at a pixel size
            ' read from resources.
            If m.ShowDialog(Canvas) = Windows.Forms.DialogResult.OK Then
                Dim targetPath As String = m.FileName
                Dim vp As sViewport = getProject.getViewportByName(TextDecoder.Decode("", 61744))
                Dim w As Integer = BinaryResources.GetInt(3334)
                Dim ht As Integer = BinaryResources.GetInt(2255)
                getProject.exportViewportAsBitmap(targetPath, vp, w, ht)
            End If

        ElseIf aa = TextDecoder.Decode("", 63580) Then
            exportDXF()

        ElseIf aa = TextDecoder.Decode("", 59120) Then
            Dim m As OpenFileDialog = New OpenFileDialog
            m.Filter = TextDecoder.Decode("", 60114)
            If m.ShowDialog(Canvas) = Windows.Forms.DialogResult.OK Then
                Dim dxfPath As String = m.FileName
                Dim sData As String = ""
                If System.IO.File.Exists(dxfPath) Then
                    Dim dxfDoc As netDxf.DxfDocument = netDxf.DxfDocument.Load(dxfPath)
                    ' When Load returns Nothing, the clipboard is left unchanged.
                    If Not IsNothing(dxfDoc) Then
                        Dim imp As New DxfSheetExporter()
                        Dim ent As New classEntitiesCollection()
                        imp.importEntities(ent, dxfDoc, TextDecoder.Decode("", 61091))
                        For Each x In ent._polylines
                            ' Each polyline becomes a header line naming its layer, followed by
                            ' one line per vertex giving the running index j and the vertex's x, y
                            ' and bulge.
                            sData &= TextDecoder.Decode("", 61630) & x.layer & TextDecoder.Decode("", 60957) & Environment.NewLine & TextDecoder.Decode("", 61500) & Environment.NewLine
                            Dim j As Integer = BinaryResources.GetInt(0)
                            For Each pt In x.vertex
                                Dim t As String = TextDecoder.Decode("", 58095) &
                                String.Format(TextDecoder.Decode("", 62132), j, pt.x, pt.y, pt.bulge)
                                sData &= t & Environment.NewLine
                                j += BinaryResources.GetInt(0)
                            Next
                            ' Cuts a resource-given number of characters off the end before adding
                            ' the closing text; when a polyline has no vertices, the cut falls in
                            ' its header line.
                            sData = Left(sData, sData.Length - BinaryResources.GetInt(2)) & Environment.NewLine & TextDecoder.Decode("", 60694) & Environment.NewLine & Environment.NewLine
                        Next
                        Clipboard.SetText(sData)
                    End If
                Else
                    ' If the file is missing, the code beeps and puts a message with the path on
                    ' the clipboard in place of data.
                    Beep()
                    Clipboard.SetText(TextDecoder.Decode("", 63157) & dxfPath)
                End If

            End If

        End If
    End Sub

    Friend Function getProject() As DrawingProject
        Return CType(Project, DrawingProject)
    End Function

    Friend Sub exportDXF(Optional ByVal path As String = Nothing)
        Dim m As SaveFileDialog
        m = New SaveFileDialog
        m.Filter = TextDecoder.Decode("", 61319)
        m.Title = TextDecoder.Decode("", 63525)
        ' The integer converts to Boolean, so any nonzero value turns the overwrite prompt on.
        m.OverwritePrompt = BinaryResources.GetInt(0)
        If m.ShowDialog(Canvas) = Windows.Forms.DialogResult.OK Then
            Dim targetPath As String = m.FileName
            Dim dxf As New DxfSheetExporter
            ' Uses the project's base text height from its settings.
            dxf.export(getProject, targetPath, getProject.Settings.baseTxtHt)
            If MsgBox(TextDecoder.Decode("", 61135), MsgBoxStyle.YesNo, TextDecoder.Decode("", 63730)) = MsgBoxResult.Yes Then
                Try
                    ' Opens the file with the application the system associates with it; any
                    ' exception is caught and ignored, and the written file stays.
                    System.Diagnostics.Process.Start(targetPath)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Friend Overrides Sub updateStatusBar(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Status text is built only after a label has been supplied through setStatusLabel.
        If Not IsNothing(StatusLabel) Then
            StatusLabel.Text = e.X.ToString & TextDecoder.Decode("", 61536) & e.Y.ToString & TextDecoder.Decode("", 63299) & ((e.X - ViewState.dx) / ViewState.Precision).ToString & TextDecoder.Decode("", 59165) & (((BinaryResources.GetInt(1) - e.Y) + ViewState.dy) / ViewState.Precision).ToString & TextDecoder.Decode("", 61337) & ViewState.Precision.ToString & TextDecoder.Decode("", 60750) & ViewState.dx.ToString & TextDecoder.Decode("", 59165) & ViewState.dy.ToString
            ' Drawing x is (e.X - dx) / Precision: with e.X = 250, dx = 50 and Precision = 2, x is
            ' 100. Drawing y subtracts e.Y, so it grows upward while screen y grows downward.
            ' CallByName reads a current-section property by name at run time and throws
            ' MissingMemberException if that property is absent.
            StatusLabel.Text = String.Format(TextDecoder.Decode("", 58456), ((e.X - ViewState.dx) / ViewState.Precision), ((BinaryResources.GetInt(1) - e.Y) + ViewState.dy) / ViewState.Precision) & String.Format(TextDecoder.Decode("", 57500), e.X, e.Y) & String.Format(TextDecoder.Decode("", 57648), CallByName(getProject.getCurrentSection, TextDecoder.Decode("", 61820), CallType.Get)) & String.Format(TextDecoder.Decode("", 59775), Project.Entities._lines.Count, Project.Entities._polylines.Count, Project.Entities._texts.Count, Project.Entities._hatches.Count, Project.Entities._blockReferences.Count)
        End If
    End Sub

    ''' <summary>
    ''' Until this is called, StatusLabel stays Nothing and updateStatusBar writes nothing.
    ''' </summary>
    Friend Sub setStatusLabel(ByVal s As ToolStripStatusLabel)
        StatusLabel = s
    End Sub

End Class
