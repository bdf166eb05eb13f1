Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared with the command-box key handler in the other part of this class. That handler sets
    ''' it from a typed X value or from the first and second points of two-click commands.
    ''' </summary>
    Private MouseX As Double

    Public Sub ClearMe(ByRef target As Object)
        ' Reads a property of target by late-bound name, casts the result to Graphics and clears
        ' it to yellow. The empty argument array has upper bound BinaryResources.GetInt(1) - 1.
        CType(CallByName(target, TextDecoder.Decode("", 63448), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}), Graphics).Clear(Color.Yellow)
    End Sub

    Public Sub GetMyFocus(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        SummaryTableBuilder.PrimaryLabel = "Handles MyByr.GotFocus"

        Try
            DrawRoutines123()
        Catch ex As Exception
            ' If drawing fails, the control disposes itself through the base class before the
            ' load-case sync below.
            MyBase.Dispose()
        End Try

        Try
            If nSectionCur <> UnitConversions.SelectedLoadCase Then
                UnitConversions.SelectedLoadCase = nSectionCur
                Me.ParentForm.Invalidate()
            End If
        Catch ef As Exception

        End Try

        CommandInput.Focus()

    End Sub

    Public Sub Me_Focused(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Try


            SummaryTableBuilder.PrimaryLabel = "Handles me.GotFocus"
            If nSectionCur <> UnitConversions.SelectedLoadCase Then
                UnitConversions.SelectedLoadCase = nSectionCur
                Me.ParentForm.Invalidate()
            End If
            If CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage <> SectionTabs.SelectedIndex Then
                ' Min runs before Max, so the lower bound from GetInt(1) wins if the two bounds
                ' cross.
                CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage = Math.Min(SectionTabs.SelectedIndex, CountryLookup.Project3D.DesignSections(nSectionCur).Stages.Count - BinaryResources.GetInt(0))
                CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage = Math.Max(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, BinaryResources.GetInt(1))
                Me.ParentForm.Invalidate()
            End If

        Catch ex As Exception
        End Try
        CommandInput.Focus()

    End Sub

End Class
