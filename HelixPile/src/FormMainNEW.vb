' Paints the current design section of a 3D project into an off-screen buffer. The buffer is then
' copied to the control in one step. Paint calls DrawRoutines123, and Resize triggers it by
' invalidating the control. Paint and Invalidated share the same expert-option reset of
' ClickCount. nSectionCur picks the section that is drawn, and DetectionErrorShown limits the
' detection error box to one showing per control instance.
#Region "Imports"


Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Imports ZedGraph
Imports DevExpress.Utils


#End Region

Partial Public Class FormMainNew
    Inherits UserControl

#Region "Declarations"
    ''' <summary>
    ''' Its X and Y are the origin passed to the pile-result track drawing.
    ''' </summary>
    Dim AnchorPoint As Point
    Public nSectionCur As Integer ' the project section currently displayed

    ' buffered Grafic Context and Grafics
    Dim GraphicsContext As BufferedGraphicsContext
    ''' <summary>
    ''' Offsets passed straight to UpdateMyDetectionPaths on every paint.
    ''' </summary>
    Dim DetectionOffsetX As Double
    Dim DetectionOffsetY As Double
    ''' <summary>
    ''' Lives only for one DrawRoutines123 call: it is allocated at the start and disposed after
    ''' Render.
    ''' </summary>
    Dim FrameBuffer As BufferedGraphics
    Dim SelectedStageIndex As Integer
    ''' <summary>
    ''' Nothing shown resets it once set, so later detection failures pass silently.
    ''' </summary>
    Dim DetectionErrorShown As Boolean
#End Region

#Region "XYZ Menu"
#End Region

    Private Sub Form_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' While the flag is set, ClickCount returns to -1 and the flag is recomputed from the
        ' numeric constant.
        If UnitConversions.ShowExpertOptions Then
            ClickCount = -1
            UnitConversions.ShowExpertOptions = NumericConstants.GetInt2(1) <> 0
        End If

        DrawRoutines123()

    End Sub

    ' A new size repaints the whole drawing, so Paint draws it again at the new width and height.
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Me.Invalidate()
    End Sub

    Private Sub Form_validated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Validated

    End Sub

    ''' <summary>
    ''' Runs the same reset as Paint, so the state is consistent before a requested repaint.
    ''' </summary>
    Private Sub Form_Invalidate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Invalidated
        If UnitConversions.ShowExpertOptions Then
            ClickCount = -1
            UnitConversions.ShowExpertOptions = NumericConstants.GetInt2(1) <> 0
        End If
    End Sub

    Rem ==================================== DRAW =========================================
    Private Sub DrawRoutines123()

        ' A fresh buffer is taken from the shared context on each paint and covers the control's
        ' DisplayRectangle.
        GraphicsContext = BufferedGraphicsManager.Current
        Dim formGraphics As Graphics = Me.CreateGraphics()
        FrameBuffer = GraphicsContext.Allocate(formGraphics,
                               Me.DisplayRectangle)

        Dim g As Graphics = FrameBuffer.Graphics

        g.Clear(Color.White)
        ' When PrimaryFlag is set, only the white clear is rendered and CommandInput is not moved.
        Dim layoutSkipped As Boolean = False
        Try
            If SummaryTableBuilder.PrimaryFlag Then
                layoutSkipped = True
            Else

                ' The same constant is subtracted from both sides, so this only tests whether the
                ' stage count differs from the tab count.
                If CountryLookup.Project3D.DesignSections(nSectionCur).Stages().Count - NumericConstants.GetInt2(0) <> SectionTabs.TabPages.Count - NumericConstants.GetInt2(0) Then
                    ' CurrentStage is read before the tabs are rebuilt and then reapplied as the
                    ' selected tab.
                    Dim t1 = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
                    Update_TBstages(CountryLookup.Project3D.DesignSections(nSectionCur), SectionTabs)
                    SectionTabs.SelectedIndex = t1
                    ' The drawing area is the form size less DrawOriginX across and DrawOriginY
                    ' plus BottomMargin down, e.g. Width 800 with DrawOriginX 100 gives 700.
                    DrawProject(g, CInt(Me.Width - DrawOriginX), CInt(Me.Height - DrawOriginY - BottomMargin), nSectionCur)
                    Me.Text = CountryLookup.Project3D.DesignSections(nSectionCur).Name
                    ' The toolbar is repositioned only when the tabs were rebuilt.
                    MainToolBar.Top = CInt(Me.Height - NumericConstants.GetInt2(306))
                Else
                    DrawProject(g, CInt(Me.Width - DrawOriginX), CInt(Me.Height - DrawOriginY - BottomMargin), nSectionCur)
                    Me.Text = CountryLookup.Project3D.DesignSections(nSectionCur).Name
                End If

                ' The first detection-path error is shown in a message box but does not stop the track
                ' drawing or the Render.
                Try
                    UpdateMyDetectionPaths(DrawOriginX, DrawOriginY, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, FrameBuffer.Graphics, DetectionScaleX, DetectionOffsetX, DetectionOffsetY, UnitConversions.LabelFont, AppState.CommonFont, DetectionScale)
                Catch ex As Exception
                    If Not DetectionErrorShown Then
                        DetectionErrorShown = True
                        MsgBox(ex.ToString(), CType(NumericConstants.GetInt2(1), MsgBoxStyle))
                    End If
                End Try

                ' Errors in the track drawing are swallowed silently.
                Try
                    PileResultDrawing.PileResultTracks_DetectDraw(g, CountryLookup.Project3D.DesignSections(nSectionCur), CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, AnchorPoint.X, AnchorPoint.Y)
                Catch ex As Exception
                End Try

                CountryLookup.Project3D.DesignSections(nSectionCur).IsConstrained = NumericConstants.GetInt2(1) <> 0

            End If

        Catch
        End Try
        ' The position is written only when it has changed.
        If Not layoutSkipped AndAlso CommandInput.Top <> StatusBar.Top + NumericConstants.GetInt2(2) Then
            CommandInput.Top = StatusBar.Top + NumericConstants.GetInt2(2)
        End If
        ' Render copies the whole frame to the screen at once, then the buffer and form Graphics
        ' are released.
        FrameBuffer.Render()
        FrameBuffer.Dispose()
        formGraphics.Dispose()
    End Sub

End Class
