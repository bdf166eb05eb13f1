Imports System.ComponentModel


Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

#Region "general"

    ''' <summary>
    ''' Checks STextBox and, for values below a recommended minimum, asks whether to keep them. The
    ''' minimum depends on the section's UnitSystem and on ModeSelector: UnitSystem 0 uses 60 in
    ''' mode 1 and 85 in mode 0, and any other UnitSystem uses 83 in mode 1 and 43 in mode 0. Style
    ''' 4 + 16 is a Yes/No box with the critical icon. Yes keeps the entry and No overwrites it. For
    ''' example, with UnitSystem 0, mode 0 and S = 70, only the 85 test fires, and No writes 21 into
    ''' the box.
    ''' </summary>
    Private Sub TXT_S_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles STextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            ' sender is typed as Object, so Text is resolved by late binding. A failed CDbl
            ' conversion jumps to the catch, which reports it beside the box.
            Dim S = CDbl(sender.Text)

            ' _sectionIndex must be a valid index into DesignSections. Any exception here is
            ' reported through ErrorNotifier like a bad number.
            If CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 0 Then
                If S < 60 And ModeSelector.SelectedIndex = 1 Then
                    If MsgBox("S=60" & " Not recomend", 4 + 16) = MsgBoxResult.No Then
                        ' The replacement value is written directly and is not compared against
                        ' the threshold again in this call.
                        sender.Text = 16
                    End If
                End If
                If S < 85 And ModeSelector.SelectedIndex = 0 Then
                    If MsgBox("S=85" & " Not recomend", 4 + 16) = MsgBoxResult.No Then
                        sender.Text = 21
                    End If
                End If
            Else
                If S < 83 And ModeSelector.SelectedIndex = 1 Then
                    If MsgBox("S=3" & " Not recomend", 4 + 16) = MsgBoxResult.No Then
                        sender.Text = 83
                    End If
                End If
                If S < 43 And ModeSelector.SelectedIndex = 0 Then
                    If MsgBox("S=43" & " Not recomend", 4 + 16) = MsgBoxResult.No Then
                        sender.Text = 2
                    End If
                End If
            End If
        Catch ex As Exception
            ' Cancel stays False, so focus can leave the box while the ErrorNotifier icon shows
            ' the message.
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' WinForms raises Validated only after Validating returns without Cancel set. This handler
    ''' then clears the ErrorNotifier text for the box.
    ''' </summary>
    Private Sub TXT_Lfree_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lfree.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Validates TXT_Lfree with the same pattern as STextBox, but only in ModeSelector mode 1. The
    ''' minimum is 96 for UnitSystem 0 and 60 otherwise. For example, with UnitSystem 1, Lfree = 50
    ''' is below 60, so the user is asked, and No writes 16.
    ''' </summary>
    Private Sub TXT_Lfree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Lfree.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim Lfree = CDbl(sender.Text)
            ' Becomes the title of the prompt. It switches to the borehole wording when StageCount
            ' is 0.
            Dim tName = UnitConversions.AppTitle & " FRM_PileLenght help"
            If UnitConversions.StageCount = 0 Then
                tName = UnitConversions.AppTitle & " FRM_BoreholeLenghtUp help"
            End If
            Dim Message As String
            If CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 0 Then
                If Lfree < 96 And ModeSelector.SelectedIndex = 1 Then
                    Message = "Lfree=3"
                    Message = Message & " Not recomend R033-05 <Использование стальных элементов конструкции для крепления концентраторов-протекторов к стволу забоя из стержневой арматуры и круглой ее в качестве поперечных элементов>"
                    ' With StageCount 0, the whole long message is replaced by the shorter
                    ' borehole text, not appended to.
                    If UnitConversions.StageCount = 0 Then
                        Message = "Borehole Lfree=3"
                        Message = Message & " Not recomend"
                    End If
                    If MsgBox(Message, 4 + 16, tName) = MsgBoxResult.No Then
                        sender.Text = 26
                    End If
                End If
            Else
                If Lfree < 60 And ModeSelector.SelectedIndex = 1 Then
                    Message = "Lfree=1,5"
                    Message = Message & " Not recomend R033-05 <Использование стальных элементов конструкции для крепления концентраторов-протекторов к стволу забоя из стержневой арматуры и круглой ее в качестве поперечных элементов>"
                    If UnitConversions.StageCount = 0 Then
                        Message = "Borehole Lfree=1,5"
                        Message = Message & " Not recomend"
                    End If
                    If MsgBox(Message, 4 + 16, tName) = MsgBoxResult.No Then
                        sender.Text = 16
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Lfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LfixTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Same rule as TXT_Lfree, applied to LfixTextBox: mode 1 only, with a minimum of 96 for
    ''' UnitSystem 0 and 60 otherwise. No resets the box to 26 or 16.
    ''' </summary>
    Private Sub TXT_Lfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LfixTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim Lfix = CDbl(sender.Text)
            Dim tNamefix = UnitConversions.AppTitle & " FRM_moduleL3 help"
            If UnitConversions.StageCount = 0 Then
                tNamefix = UnitConversions.AppTitle & " FRM_BoreholeLenghtDown help"
            End If
            Dim Message As String
            If CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 0 Then
                If Lfix < 96 And ModeSelector.SelectedIndex = 1 Then
                    Message = "Lfix=3"
                    Message = Message & " Not recomend R033-05 <Использование стальных элементов конструкции для крепления концентраторов-протекторов к стволу забоя из стержневой арматуры и круглой ее в качестве поперечных элементов>"
                    If UnitConversions.StageCount = 0 Then
                        Message = "Borehole Lfix=3"
                        Message = Message & " Not recomend"
                    End If
                    If MsgBox(Message, 4 + 16) = MsgBoxResult.No Then
                        sender.Text = 26
                    End If
                End If
            Else
                If Lfix < 60 And ModeSelector.SelectedIndex = 1 Then
                    Message = "Lfix=1,5"
                    Message = Message & " Not recomend R033-05 <Использование стальных элементов конструкции для крепления концентраторов-протекторов к стволу забоя из стержневой арматуры и круглой ее в качестве поперечных элементов>"
                    If UnitConversions.StageCount = 0 Then
                        Message = "Borehole Lfix=1,5"
                        Message = Message & " Not recomend"
                    End If
                    If MsgBox(Message, 4 + 16) = MsgBoxResult.No Then
                        sender.Text = 16
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves KTextBox, KeyInputOne and KeyInputTwo. sender tells which box gets its
    ''' error cleared.
    ''' </summary>
    Private Sub TXT_K_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles KTextBox.Validated, KeyInputOne.Validated, KeyInputTwo.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Shared check for the three K boxes. It accepts any number, including negatives, then rejects
    ''' values below 8 by throwing. For example, entering 5 shows "Influence coefficient  &lt;8"
    ''' next to that box.
    ''' </summary>
    Private Sub TXT_K_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles KTextBox.Validating, KeyInputOne.Validating, KeyInputTwo.Validating
        Try
            ValidateNumber(sender)
            Dim K = CDbl(sender.Text)
            If K < 8 Then Throw New Exception("Influence coefficient  <8")
        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Prestress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrestressTextBox2.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Only a numeric check. The CDbl line makes a conversion failure reach the catch as well.
    ''' </summary>
    Private Sub TXT_Prestress_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PrestressTextBox2.Validating
        Try
            ValidateNumber(sender)
            Dim L = CDbl(sender.Text)

        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinStageBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Validates the first stage number. CInt rounds to the nearest integer, halves to even, and
    ''' the rounded value is written back, so "2.6" becomes 3. The accepted range is 1 to the larger
    ''' of MaxStageBox and the section's Nstages. For example, with MaxStageBox 4 and Nstages 6, an
    ''' entry of 7 is rejected. A non-numeric MaxStageBox also throws, and the message appears on
    ''' MinStageBox.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MinStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim tStage1 = CInt(sender.text)
            sender.text = tStage1
            Dim Stages As Integer = CInt(MaxStageBox.Text)
            Stages = Math.Max(Stages, CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages)
            Dim Ninit As Integer = 1
            If tStage1 < Ninit Or tStage1 > Stages Then Throw New Exception("Pr1=" & Ninit & ", but Pr1>" & Stages)
        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxStageBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Validates the last stage number. It must lie between MinStageBox, raised to at least 1, and
    ''' the section's Nstages. For example, with MinStageBox 3 and Nstages 5, an entry of 2 is
    ''' rejected and 5 is accepted.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaxStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim tStage2 = CInt(sender.Text)
            sender.text = tStage2
            Dim Stages As Integer = CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages
            Dim Ninit As Integer = CInt(MinStageBox.Text)
            Ninit = Math.Max(1, Ninit)
            If tStage2 < Ninit Or tStage2 > Stages Then Throw New Exception("Pr2=" & Ninit & ", but Pr2>" & Stages)
        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_LuH_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LuHTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Only checks that the horizontal unbraced length is a positive number.
    ''' </summary>
    Private Sub TXT_LuH_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LuHTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim L = CDbl(sender.Text)

        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_LuV_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LuVTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Only checks that the vertical unbraced length is a positive number.
    ''' </summary>
    Private Sub TXT_LuV_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LuVTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim L = CDbl(sender.Text)

        Catch ex As Exception
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Angle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AngleTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

#End Region
End Class
