Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Picks the status-bar prompt for whichever command DeepCommandManager reports as active and
    ''' writes it into one panel of InfoStatusBar. The commands are tested in an If/ElseIf chain and
    ''' the first active one wins, so the order of the tests decides priority when more than one
    ''' command reports active. For multi-step commands the shared ClickCount field chooses the
    ''' prompt, and several branches also change ClickCount before choosing.
    ''' </summary>
    Public Sub UpdateCurrentCommand()

        ' S is assigned only inside branches, so when no test matches it still holds its default
        ' Nothing when it is written to the panel.
        Dim S$
        ' PrimaryLabel is reset on every call, whatever command is active.
        SummaryTableBuilder.PrimaryLabel = TextDecoder.Decode("", 60259)

        ' The empty text set here lasts only if no command branch below assigns S afterwards.
        If UnitConversions.DrawButtonsArePushed() = (BinaryResources.GetInt(1) <> 0) Then
            S = ""
        End If

        ' Each test decodes a command key and asks DeepCommandManager whether that command is
        ' active. A later branch runs only when every earlier test has failed.
        If (DeepCommandManager.IsActive(TextDecoder.Decode("", 58866))) Then
            ' This command sets ClickCount to the resource value outright instead of only raising
            ' it, so every call restarts its step count.
            ClickCount = BinaryResources.GetInt(1)
            S = TextDecoder.Decode("", 59875)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58974))) Then
            ' Clamp-then-select: ClickCount is raised to at least GetInt(1), and the raised value
            ' is written back to the shared field, so later calls and click handlers see it. A
            ' count that matches no Case leaves S unchanged.
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 58846)
                ' The Case value is read from BinaryResources at run time, so which count shows
                ' this prompt depends on that resource.
                Case Is = BinaryResources.GetInt(0)
                    S = TextDecoder.Decode("", 58846)
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58887))) Then
            S = TextDecoder.Decode("", 62620)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 61401))) Then
            S = TextDecoder.Decode("", 62144)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 63425))) Then
            S = TextDecoder.Decode("", 63263)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 57645))) Then
            ' Same clamp-then-select pattern: after raising, the count picks among three prompts,
            ' and count 2 blanks the text.
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 58579)
                Case Is = 1
                    S = TextDecoder.Decode("", 58595)
                Case Is = 2
                    ' An empty string blanks the panel once this command reaches count 2.
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 60969))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 57608)
                Case Is = 1
                    S = TextDecoder.Decode("", 57984)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 62024))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 59974)
                Case Is = 1
                    S = TextDecoder.Decode("", 58449)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 57970))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 62513)
                Case Is = 1
                    S = TextDecoder.Decode("", 57984)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58717))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 59160)
                Case Is = 1
                    S = TextDecoder.Decode("", 57984)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 57994))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 62587)
                Case Is = 1
                    S = TextDecoder.Decode("", 62084)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58489))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 63105)
                ' The Is >= form matches every count from GetInt(0) upward, not a single step.
                Case Is >= BinaryResources.GetInt(0)
                    ' The prompt embeds a number: the upper bound of NodalLoads in dimension
                    ' GetInt(1), plus GetInt(3). It is converted to text and placed between two
                    ' decoded fragments.
                    S = TextDecoder.Decode("", 61696) & (UnitConversions.NodalLoads.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60608)
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58717))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 58417)
                Case Is = 1
                    S = TextDecoder.Decode("", 60081)
                Case Is = 2
                    S = TextDecoder.Decode("", 59334)
                Case Is = 3
                    S = TextDecoder.Decode("", 59831)
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 60464))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 60665)
                Case Is = 1
                    S = TextDecoder.Decode("", 57344)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59887))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 58638)
                Case Is = 1
                    S = TextDecoder.Decode("", 59180)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 60090))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 60723)
                Case Is = 1
                    S = TextDecoder.Decode("", 58149)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 61331))) Then
            ' Single-prompt commands ignore ClickCount and leave it as it is.
            S = TextDecoder.Decode("", 63463)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59050))) Then
            S = TextDecoder.Decode("", 57817)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 60027))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 58146)
                Case Is = 1
                    S = TextDecoder.Decode("", 60033)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 57756))) Then
            If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
            Select Case ClickCount
                Case Is = 0
                    S = TextDecoder.Decode("", 60584)
                Case Is = 1
                    S = TextDecoder.Decode("", 57800)
                Case Is = 2
                    S = ""
            End Select
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59703))) Then
            S = TextDecoder.Decode("", 58818)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 62034))) Then
            S = TextDecoder.Decode("", 57476)
        ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 61053))) Then
            S = TextDecoder.Decode("", 61872)
        Else
            ' This test is a separate If, not part of the chain that follows. When both it and a
            ' later command are active, the later assignment overwrites S.
            If (DeepCommandManager.IsActive(TextDecoder.Decode("", 60508))) Then
                S = TextDecoder.Decode("", 62769)
            End If

            ' This inner chain is reached only when none of the outer commands is active.
            If (DeepCommandManager.IsActive(TextDecoder.Decode("", 57907))) Then
                S = TextDecoder.Decode("", 61383)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 57404))) Then
                ' These branches do not clamp ClickCount. Count 0 and counts above GetInt(1) each
                ' have a prompt, and any other count leaves S as it was.
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 62130)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 57508)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 63055))) Then
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 62922)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 62427)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58331))) Then
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 62035)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 58296)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59624))) Then
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 58013)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 60116)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59683))) Then
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 62711)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 62903)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 63228))) Then
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 58997)
                    Case Is > BinaryResources.GetInt(1)
                        S = TextDecoder.Decode("", 62360)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58079))) Then
                S = TextDecoder.Decode("", 62426)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58282))) Then
                S = TextDecoder.Decode("", 58209)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 62901))) Then
                S = TextDecoder.Decode("", 60931)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58689))) Then
                S = TextDecoder.Decode("", 58603)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58896))) Then
                ' From here on, commands inside the Else part go back to the clamp-then-select
                ' pattern used in the outer chain.
                If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 63084)
                    Case Is = 1
                        S = TextDecoder.Decode("", 62115)
                    Case Is = 2
                        S = ""
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 61518))) Then
                If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 59178)
                    Case Is = 1
                        S = TextDecoder.Decode("", 59582)
                    Case Is = 2
                        S = ""
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 59197))) Then
                ' As in the outer chain, the second Case compares against GetInt(0) at run time
                ' rather than a fixed step.
                If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 58470)
                    Case Is = BinaryResources.GetInt(0)
                        S = TextDecoder.Decode("", 62823)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 58516))) Then
                If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 61664)
                    Case Is = BinaryResources.GetInt(0)
                        S = TextDecoder.Decode("", 59116)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 60393))) Then
                If ClickCount < BinaryResources.GetInt(1) Then ClickCount = BinaryResources.GetInt(1)
                Select Case ClickCount
                    Case Is = 0
                        S = TextDecoder.Decode("", 58605)
                    Case Is = BinaryResources.GetInt(0)
                        S = TextDecoder.Decode("", 63443)
                End Select
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 62232))) Then
                ' The last two commands show a fixed prompt with no step logic. If neither
                ' matches, S keeps whatever the earlier tests left.
                S = TextDecoder.Decode("", 59510)
            ElseIf (DeepCommandManager.IsActive(TextDecoder.Decode("", 62306))) Then
                S = TextDecoder.Decode("", 59688)
            End If
        End If
        ' The panel index comes from GetInt(2). The final S, from whichever branch set it last,
        ' replaces that panel's text.
        InfoStatusBar.Panels(BinaryResources.GetInt(2)).Text = S

    End Sub


End Class
