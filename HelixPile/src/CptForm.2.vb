Partial Public Class CptForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks whether layers should get OCR, and on Yes interprets the selected CPT record into a
    ''' copy of the current boring. The user then chooses between adding the copy as a new boring
    ''' and overwriting the source boring.
    ''' </summary>
    Private Sub ExportSingleCPTlog(cptLog As Object)
        '考慮OCR與否
        Dim doOCR As Boolean = Me.EnableCheck.Checked
        Dim DefaultWL As Double
        Try
            DefaultWL = CDbl(cptLog.Levels)
        Catch ex As Exception

        End Try

        Dim consolidated As Boolean
        ' The consolidated flag is set only when the late-bound Levels value equals ActionButton's
        ' Name; it is passed as the last argument to SetSoilTypesAndBoring.
        If cptLog.Levels = Me.ActionButton.Name Then
            '壓密層
            consolidated = True
        End If

        Dim Index As Integer
        Try
            Index = Me.BoringList.SelectedIndex
            Dim sp As New CptAnalysis.CptImporter
            Dim tSmBOut As String = "是否需要把某些土層賦予OCR? "

            ' The water level is taken from the first design section, while the boring index below
            ' comes from the section of the selected load case.
            Dim WL As Double = CountryLookup.Project3D.DesignSections(0).Water.Height
            If MsgBox(tSmBOut, MsgBoxStyle.YesNo, "Soil Settings") = MsgBoxResult.Yes Then

                Dim LimitValue As Double

                ' Text in NameTextBox2 that cannot convert throws, and the outer Catch ends the
                ' routine silently; without the option the limit is 130.0.
                If Me.OptionCheck.Checked = True Then
                    LimitValue = Me.NameTextBox2.Text
                Else
                    LimitValue = 130.0
                End If

                Dim I As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex
                Dim profile As New SoilProfiling.SoilProfile

                profile.SplitFactorA = Me.FirstTextBox.Text
                Dim tmOutputMsg2 = "要不要也把土層參數寫入BoringData之中? "

                Dim NewBoring As New BoringHelpers.Boring(False, False)
                Dim OriginBoring As BoringHelpers.Boring
                If Not I <= CountryLookup.Project3D.Borings.Count - 1 Then
                    OriginBoring = New BoringHelpers.Boring(False, False)
                    OriginBoring.Name = "_BD-Origin"
                    OriginBoring.Layers(1).OCR = 4.0
                    OriginBoring.Layers(1).Ko = 1.7
                    CountryLookup.Project3D.Borings.Add(OriginBoring)
                End If
                ' The interpretation works on a copy, so the stored boring stays unchanged until
                ' the user answers below.
                CountryLookup.Project3D.Borings(I).CopyTo(NewBoring, False, True)
                profile.SetSoilTypesAndBoring(LimitValue, CountryLookup.Project3D.Sleeves, _cptRecords(Me.BoringList.SelectedIndex), NewBoring, WL, CountryLookup.Project3D.GeneralInfo, Me.AutoSaveCheck.Checked, consolidated)

                If MsgBox(tmOutputMsg2, MsgBoxStyle.YesNo, "BoringData") = MsgBoxResult.Yes Then
                    CountryLookup.Project3D.Borings.Add(NewBoring)
                    I = CountryLookup.Project3D.Borings.Count - 1
                    ' With 3 borings before the add, the list reaches 4 and the new one is named
                    ' "CPT Interpreted Boring 4".
                    CountryLookup.Project3D.Borings.Item(I).Name = "CPT Interpreted Boring " & CountryLookup.Project3D.Borings.Count
                Else
                    '這程式是直接覆蓋  以下是覆蓋
                    NewBoring.CopyTo(CountryLookup.Project3D.Borings(I), False, True)
                End If

                MsgBox("Done", MsgBoxStyle.OkOnly, "CPT")

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub DGR_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles ResultsGrid.CellValidating
        Dim col As Double
        Dim newCellValue As Double = Double.NaN
        Dim columnIndex As Integer = e.ColumnIndex
        Dim rowIndex As Integer = e.RowIndex

        Try
            ' Late-bound indexing reads the cell's current Value; a failed conversion, including a
            ' Nothing value, cancels validation and sets the message on the grid's error marker.
            newCellValue = CDbl(sender(columnIndex, rowIndex).Value.ToString())
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider.SetError(sender, ex.Message)
        End Try
        Try

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider.SetError(sender, ex.Message)
        End Try

    End Sub

End Class
