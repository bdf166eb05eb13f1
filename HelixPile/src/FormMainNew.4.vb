Imports DevExpress.Utils.Extensions
Imports GMap.NET
Imports Assets
Imports DeepEx
Imports DevExpress.Utils.Svg
Imports System.Drawing.Text
Imports DevExpress.Utils.Drawing
Imports Newtonsoft.Json
Imports GeometryLib
Imports DevExpress.XtraPrinting
Imports DeepEx.uCalculationZedGraph
Imports System.CodeDom
Imports DevExpress.Utils.Drawing.Helpers

Partial Public Class FormMainNew
    Inherits UserControl

    ''' <summary>
    ''' World Y of the cursor. ME_MouseMOVE produces it from the pixel Y through the ground-profile
    ''' scale, then clamps, snaps and rounds it. Key_Press overwrites it with typed coordinates, and
    ''' MouseDown reads it as the click position.
    ''' </summary>
    Private MouseY As Double

    Private LastStageIndex As Integer

    ''' <summary>
    ''' Point buffers indexed by click number. Key_Press keeps a typed surcharge's start in slot 1
    ''' and its end in slot 4. MouseDown stores node coordinates in slots chosen by resource
    ''' indices. Both arrays must already be sized for those slots before any click arrives.
    ''' </summary>
    Dim _clickXs(), _clickYs() As Double                  'used to store mouse points for drawing plots

    ''' <summary>
    ''' Horizontal drag origin. MouseDown sets it either to the cursor X or to the X of the
    ''' surcharge end that was picked.
    ''' </summary>
    Dim _dragStartX As Double
    ''' <summary>
    ''' When True, MouseDown treats the press as a deletion request and overrides the helical flags.
    ''' MouseDown reassigns it at the end of every press.
    ''' </summary>
    Dim IsDeleteMode As Boolean
    Dim MenuRedrawMode As Integer
    Dim RubberBanding_MC As Boolean
    Dim sisImax, sisJmax As Double
    Dim idBoring As Integer


#Disable Warning BC40008 ' Type or member is obsolete
#Enable Warning BC40008 ' Type or member is obsolete
#Disable Warning BC40008 ' Type or member is obsolete
#Enable Warning BC40008 ' Type or member is obsolete

    ''' <summary>
    ''' Only three keys are acted on. 'I' (character code 73) pushes a command button. Ctrl+X (code
    ''' 24) turns the coordinates typed in CommandInput into a click for the surcharge or line-load
    ''' command. Ctrl+S (code 19) trims the typed text. Every key, handled or not, ends with
    ''' UpdateCurrentCommand.
    ''' </summary>
    Public Sub Key_Press(sender As Object, ex As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, CommandInput.KeyPress, KeyInputBox.KeyPress
        Dim at, my, mr As Double
        Dim pm As Integer
        Dim n As Integer
        Dim nk As String
        Dim iq, ir As Integer
        Dim nt As Integer

        ' Captured before anything changes. This is the stage of the current section whose
        ' calculated flag is checked, and the stage passed to ResetCalculated when a typed
        ' surcharge is committed.
        Dim nOldSecCur As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage

        For pm = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
            nt = Math.Max(nt, CountryLookup.Project3D.DesignSections(pm).Stages.Count - 1)
        Next

        ' Auto-update is switched off for every key before any edit below runs.
        AppState.AutoUpdate = False

        nk = ex.KeyChar.ToString
        n = Asc(ex.KeyChar)

        ' 'I' abandons any half-entered multi-point input by zeroing ClickCount, so the next typed
        ' or clicked point starts a new item.
        If n = 73 Then
            DeepCommandManager.PushButton(StringResources.Decode("", 59495), False)
            Me.ClickCount = 0

        Else

            ' New loads go to the parent design section rather than to nSectionCur itself, so a
            ' child section adds to its parent's surcharge and line-load lists.
            iq = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)

            If n = 24 Then '   ctrl x

                Dim bOK As Boolean
                If CountryLookup.Project3D.DesignSections(nSectionCur).IsCalculated Or CountryLookup.Project3D.DesignSections(nSectionCur).Stages(nOldSecCur).IsCalculated Then
                    bOK = True
                End If

                AppState.AutoUpdate = False

                Dim DefaultValue$ = CommandInput.Text
                If DeepCommandManager.IsActive(StringResources.Decode("", 59009)) Then

                    DefaultValue = CommandInput.Text
                    ' TEXT_ToCoordinates returns True only when the text parses. On failure
                    ' ClickCount is left as it was, but the typed text is still cleared at the end
                    ' of the Ctrl+X branch.
                    If UnitConversions.TEXT_ToCoordinates(DefaultValue, at, my, mr, StringResources.Decode("", 61729), 0, True) Then
                        Me.ClickCount += 1
                        ' The first entry only stores the start point in slot 1 and moves the
                        ' cursor there.
                        If Me.ClickCount = 1 Then  '...first click

                            Me.MouseX = at
                            Me.MouseY = my

                            Me._clickXs(1) = at
                            Me._clickYs(1) = my

                        ElseIf Me.ClickCount >= 4 Then '...second click
                            Me.MouseX = at
                            Me.MouseY = my
                            Me._clickXs(4) = at
                            Me._clickYs(4) = mr

                            ' The reset runs before the surcharge is added and ExamineAllLinks
                            ' runs after, so the links are checked against the list that includes
                            ' the new surcharge. An exception from AddNewSurfaceSurcharge is
                            ' swallowed, and the link check, ClickCount reset and redraw still
                            ' happen.
                            SummaryTableBuilder.ResetCalculated(CountryLookup.Project3D.DesignSections(iq).Stages, nOldSecCur, True)
                            Try
                                SummaryTableBuilder.AddNewSurfaceSurcharge _
                                (CountryLookup.Project3D.DesignSections(iq).Surcharges, Me._clickXs(1), Me._clickYs(1), Me._clickXs(4), Me._clickYs(4), NumericConstants.GetDouble(9), NumericConstants.GetDouble(8), iq)
                            Catch ex1 As Exception
                            End Try

                            SummaryTableBuilder.ExamineAllLinks(iq, CountryLookup.Project3D.DesignSections)

                            Me.ClickCount = 0

                            DrawRoutines123()
                        End If
                    End If

                ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 59454)) Then

                    ' A line load needs a single point, so it is created on the first entry and
                    ' ClickCount returns to 0 at once.
                    DefaultValue = CommandInput.Text
                    If UnitConversions.TEXT_ToCoordinates(DefaultValue, at, my, mr, StringResources.Decode("", 61729), 0, True) Then
                        Me.ClickCount += 1
                        If Me.ClickCount = 1 Then  '...first click

                            Me.MouseX = at
                            Me.MouseY = my

                            Me._clickXs(1) = at
                            Me._clickYs(1) = my

                            Try
                                SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(iq).LineLoads, False, _
                                                         Me._clickXs(1), Me._clickYs(1), NumericConstants.GetDouble(9), NumericConstants.GetDouble(8), iq)

                                SummaryTableBuilder.ExamineAllLinks(iq, CountryLookup.Project3D.DesignSections)
                                Me.ClickCount = 0
                            Catch ex1 As Exception

                                ' If the first add throws, the parent's LineLoads list is resized
                                ' by RedimMyLineLoads to the parent's stage count minus one. The
                                ' add is then retried with True as its second argument.
                                Me.ClickCount = 0
                                SummaryTableBuilder.RedimMyLineLoads(CountryLookup.Project3D.DesignSections(iq).LineLoads, _
                                                    CountryLookup.Project3D.DesignSections(iq).Stages.Count - 1)
                                SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(iq).LineLoads, True, _
                                                         Me._clickXs(1), Me._clickYs(1), NumericConstants.GetDouble(9), NumericConstants.GetDouble(8), iq)

                                SummaryTableBuilder.ExamineAllLinks(iq, CountryLookup.Project3D.DesignSections)

                            End Try

                        End If
                    End If
                End If

                ' Cleared after every Ctrl+X, whether or not a point was accepted, so the next
                ' coordinates start from empty text.
                Me.CommandInput.Text = ""
                DrawRoutines123()

            ElseIf n = 19 Then
                Try
                    nk = Me.CommandInput.Text
                    ir = nk.Length - 1
                    If ir > 0 Then
                        nk = nk.Substring(0, ir)
                    ElseIf ir = 0 Then
                        nk = ""
                    End If
                Catch ex1 As Exception
                End Try
            Else
                nk = ex.KeyChar
            End If

        End If

        ' Runs for every key, including 'I' and ignored keys.
        UpdateCurrentCommand()
    End Sub

    ''' <summary>
    ''' Sets the cursor shape for panning and converts the pixel position into clamped, optionally
    ''' snapped world coordinates shown in the status bar. It then redraws when an active drawing
    ''' command or a hover change needs live feedback. Any exception silently ends the handler,
    ''' including before CommandInput regains focus.
    ''' </summary>
    Private Sub ME_MouseMOVE(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        SummaryTableBuilder.PrimaryLabel = StringResources.Decode("", 62818)

        Try

            ' Under the pan command, the hold cursor appears only with the button matching
            ' NumericConstants.GetInt(2238) and a non-negative ActionCode, and that case also
            ' marks a redraw as pending. Without that button the hand cursor shows.
            If DeepCommandManager.IsActive(StringResources.Decode("", 59282)) Then  '...PAN
                If e.Button = NumericConstants.GetInt(2238) Then
                    If ActionCode >= 0 Then
                        RedrawPending = True
                        Me.Cursor = Cursors.NoMove2D
                    End If
                Else
                    Me.Cursor = Cursors.Hand
                End If
            Else
                Me.Cursor = Cursors.Default
            End If

            Me.MouseX = e.X
            Me.MouseY = e.Y

            ' AnchorPoint keeps the raw pixel position, which MouseDown's pixel hit tests use.
            ' MouseX and MouseY become world values.
            Me.AnchorPoint.X = e.X
            Me.AnchorPoint.Y = e.Y

            ' Pixel to world: X grows right from DrawOriginX and Y grows up from DrawOriginY.
            ' Example: DrawOriginX 100, XScale 20, Xmin -5 and pixel X 300 give (300-100)/20-5 =
            ' 5. DrawOriginY 400, YScale 20, Ymax 10 and pixel Y 200 give (400-200)/20+10 = 20.
            Me.MouseX = (Me.MouseX - Me.DrawOriginX) / CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.XScale + CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Xmin
            Me.MouseY = (Me.DrawOriginY - Me.MouseY) / CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.YScale + CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Ymax


            ' X is held between the project's Left and Right, and Y between the ground profile's
            ' Ymin and Ymax, so the 20 from the example above becomes 10.
            If Me.MouseX < CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Left Then Me.MouseX = CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Left
            If Me.MouseX > CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Right Then Me.MouseX = CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Right
            If Me.MouseY > CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Ymax Then Me.MouseY = CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Ymax
            If Me.MouseY < CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Ymin Then Me.MouseY = CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.Ymin

            ' Snapping rounds to the nearest multiple of DefaultSpacing. With spacing 0.5, an X of
            ' 5.37 gives Round(10.74) = 11, times 0.5 = 5.5. Snapping happens after clamping, so a
            ' snapped value can land just past a clamp limit.
            If UnitConversions.IsSnapEnabled Then

                Me.MouseX = Math.Round(Me.MouseX / UnitConversions.DefaultSpacing, 0) * UnitConversions.DefaultSpacing
                Me.MouseY = Math.Round(Me.MouseY / UnitConversions.DefaultSpacing, 0) * UnitConversions.DefaultSpacing

            End If

            ' Rounding to three decimals keeps the status-bar text short and makes the stored
            ' point match what is displayed.
            Me.MouseX = Math.Round(Me.MouseX, 3)
            Me.MouseY = Math.Round(Me.MouseY, 3)

            ' The force label depends on AppState.ForceAxis. The panel then shows the section's
            ' current stage and its highest stage index (stage count minus one).
            Dim sForce$ = "Force (Tz):"
            If AppState.ForceAxis = 1 Then sForce = "Force (Ty ):"

            InfoStatusBar.Panels.Item(0).Text = sForce & (CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage) & " Stage :" &
                        (CountryLookup.Project3D.DesignSections(nSectionCur).Stages.Count - 1)

            InfoStatusBar.Panels.Item(1).Text = "   X: " & Me.MouseX
            InfoStatusBar.Panels.Item(3).Text = "   Y: " & Me.MouseY

            ' Panel 17 shows the horizontal-to-vertical scale ratio rounded to three places; for
            ' example, XScale 20 and YScale 10 show "2 ".
            InfoStatusBar.Panels.Item(17).Text = Math.Round((CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.XScale /
                                                  CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.YScale), 3) & " "

            ' Panel 2 is blanked only when no drawing button is pushed.
            If Not CBool(UnitConversions.DrawButtonsArePushed()) Then
                InfoStatusBar.Panels.Item(2).Text = ""
            End If


            UpdateCurrentCommand()

            ' rs starts False and is passed to DetectMouseIsOver; the last branch below redraws
            ' when it is True.
            Dim rs As Boolean = False
            DetectMouseIsOver(nSectionCur, rs)


            ' Each of these commands redraws on every move to give live feedback. The later ones
            ' redraw only once a first click has been taken (ClickCount > 0). The first matching
            ' command wins.
            If DeepCommandManager.IsActive(StringResources.Decode("", 57596)) Then

                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 62573)) Then

                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 58297)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 59495)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 59291)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 58064)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 62145)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 58862)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 62586)) Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 60595)) _
                    AndAlso Me.ClickCount > 0 Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 63227)) _
                AndAlso Me.ClickCount > 0 Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 62549)) _
                    AndAlso Me.ClickCount > 0 Then

                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(StringResources.Decode("", 58862)) _
                    AndAlso Me.ClickCount > 0 Then

                DrawRoutines123()
            ElseIf rs Then

                DrawRoutines123()

            End If

            ' Focus returns to CommandInput on every move, so typed coordinates and keys reach it.
            If CommandInput.Focused = False Then
                CommandInput.Focus()
            End If

        Catch ex As Exception
        End Try


    End Sub


End Class
