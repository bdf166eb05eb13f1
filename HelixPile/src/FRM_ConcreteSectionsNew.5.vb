Option Compare Text

Imports OpenTK
Imports netDxf
Imports OpenTK.Graphics.OpenGL
Imports Font = System.Drawing.Font
Imports GeometryLibNet

Partial Public Class FRM_ConcreteSectionsNew
    Inherits System.Windows.Forms.Form

#Region "Properties"


    ''' <summary>
    ''' Square sections keep FlangeWidth equal to WebThickness, so one box sets both, while other
    ''' types change only the web. The first CDbl rejects the empty text that ValidateNumber lets
    ''' through.
    ''' </summary>
    Private Sub TXT_Bw_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles BwTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim intWR As Double = CDbl(sender.Text)
            Dim bw As Double = CDbl(BwTextBox.Text)
            If _sections(SectionList.SelectedIndex).Type = SectionType.Square Then
                _sections(SectionList.SelectedIndex).FlangeWidth = bw
                _sections(SectionList.SelectedIndex).WebThickness = bw
            Else
                _sections(SectionList.SelectedIndex).WebThickness = bw
            End If

        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the section state, then sets the selected row back to the index read before the
    ''' rebuild.
    ''' </summary>
    Private Sub TXT_Bf_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BfTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        With SectionList
            Dim tmpIndex = .SelectedIndex
            ResetDetailedSection(tmpIndex)
            .SelectedIndex = tmpIndex
        End With
    End Sub
    ''' <summary>
    ''' The flange width is stored at once, so the rebuild in the Validated handler already uses it.
    ''' </summary>
    Private Sub TXT_BfValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BfTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim intWR As Double = CDbl(sender.Text)
            Dim bf As Double = CDbl(BfTextBox.Text)
            _sections(SectionList.SelectedIndex).FlangeWidth = bf
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_tf_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TfTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        With SectionList
            Dim tmpIndex = .SelectedIndex
            ResetDetailedSection(tmpIndex)
            .SelectedIndex = tmpIndex
        End With
    End Sub
    Private Sub TXT_tf_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TfTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim intWR As Double = CDbl(sender.Text)
            Dim tf As Double = CDbl(TfTextBox.Text)
            _sections(SectionList.SelectedIndex).FlangeThickness = tf
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_R_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        With SectionList
            Dim tmpIndex = .SelectedIndex
            ResetDetailedSection(tmpIndex)
            .SelectedIndex = tmpIndex
        End With
    End Sub
    ''' <summary>
    ''' RTextBox feeds Height, as GetForm does for the types in its first branch.
    ''' </summary>
    Private Sub TXT_R_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim intWR As Double = CDbl(sender.Text)
            Dim h As Double = CDbl(RTextBox.Text)
            _sections(SectionList.SelectedIndex).Height = h
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_C_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CclearStopBox.Validated
        InputErrorProvider.SetError(sender, "")
        With SectionList
            Dim tmpIndex = .SelectedIndex
            ResetDetailedSection(tmpIndex)
            .SelectedIndex = tmpIndex
        End With
    End Sub
    ' ConcreteSection.ClearanceType: 0, its default, takes the typed value as C (SetCclearFromC); 1 sets C from the clear cover.
    Private Enum ConcreteClearanceType
        equalsC = 0
    End Enum
    ''' <summary>
    ''' ClearanceType values other than 0 and 1 accept the number but change nothing.
    ''' </summary>
    Private Sub TXT_C_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CclearStopBox.Validating
        Try
            ValidateNumber(sender)
            Dim intWR As Double = CDbl(sender.Text)
            Dim c As Double = CDbl(CclearStopBox.Text)
            With _sections(SectionList.SelectedIndex)
                Select Case .ClearanceType
                    Case ConcreteClearanceType.equalsC
                        .SetCclearFromC(c, .ShearRebar)
                    Case 1
                        .SetCvalueAll(c, .ShearRebar)
                End Select
            End With
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An index of -1 skips the form update but still reaches _rebarGroups(-1), which throws. The
    ''' empty Catch swallows that, and also a missing SectionState, and the form and drawing are
    ''' invalidated in every case.
    ''' </summary>
    Private Sub LST_ConcreteSections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SectionList.SelectedIndexChanged
        Try
            Dim tmpIndex As Integer = SectionList.SelectedIndex
            If tmpIndex >= 0 Then
                UpdateMyWaleForm(_sections(tmpIndex))
            End If
            ' Fits the section state to the picture box height and width and keeps the result in
            ' _drawScale for painting.
            Me._drawScale = Me._rebarGroups(tmpIndex).SetDrawScale(0, 0, DrawPictureBox.Height, DrawPictureBox.Width, _elementKey)
            Me.Invalidate()
        Catch
        End Try
        Me.Invalidate()
        Me.DrawPictureBox.Invalidate()
    End Sub

    ''' <summary>
    ''' These handlers have no Handles clause and only set the preview icon to a fixed image index.
    ''' </summary>
    Private Sub RBTN_Rectangular_CheckedChanged(sender As Object, e As EventArgs)
        SectionPictureBox.Image = IconImageList.Images(0)
    End Sub
    Private Sub RBTN_T_Section_CheckedChanged(sender As Object, e As EventArgs)
        SectionPictureBox.Image = IconImageList.Images(1)
    End Sub
    Private Sub RBTN_Reversed_T_Section_CheckedChanged(sender As Object, e As EventArgs)
        SectionPictureBox.Image = IconImageList.Images(3)
    End Sub

    Private Sub RBTN_Circular_CheckedChanged(sender As Object, e As EventArgs)
        SectionPictureBox.Image = IconImageList.Images(15)
    End Sub

    Private Sub RBTN_G_Section_CheckedChanged(sender As Object, e As EventArgs)
        SectionPictureBox.Image = IconImageList.Images(2)
    End Sub

    ''' <summary>
    ''' Validating has already matched the text to a list item. The looked-up bar area is rounded to
    ''' two decimals, and the layer area is Position2 times that area, so 4 bars of 1.27 give 5.08.
    ''' Failures are swallowed and the section is rebuilt anyway.
    ''' </summary>
    Private Sub CBX_RBot_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightBottomComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim rebarText As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        Try
            _sections(tmpIndex).RSbot(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), rebarText)
            _sections(tmpIndex).RSbot(0).Bar.SteelArea = Math.Round(_sections(tmpIndex).RSbot(0).Bar.SteelArea, 2)
            _sections(tmpIndex).RSbot(0).SteelArea = Math.Round(_sections(tmpIndex).RSbot(0).Position2 * _sections(tmpIndex).RSbot(0).Bar.SteelArea, 2)
        Catch
        End Try
        With SectionList

            Dim tmp = .SelectedIndex
            ResetDetailedSection(tmp)
            .SelectedIndex = tmp
        End With
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' The typed text must equal one of the combo's items, and under Option Compare Text this
    ''' StrComp ignores case. A match jumps past the Throw; otherwise the configured message is
    ''' thrown and shown by the error provider.
    ''' </summary>
    Private Sub CBX_Rbot_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RightBottomComboBox.Validating
        Try
            Dim rebarText As String = sender.Text
            Dim rs As String
            For i = 0 To RightBottomComboBox.Items.Count - 1
                rs = RightBottomComboBox.Items(i)
                If StrComp(rebarText, rs) = 0 Then GoTo Salto
            Next
            rebarText = SelectConfigTextByIndex(56)
            rebarText = SelectConfigTextByIndex(53)
            Throw New Exception(rebarText)
Salto:
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub CBX_RTop_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightTopComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim rebt As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        Try
            _sections(tmpIndex).RStop(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), rebt)
            _sections(tmpIndex).RStop(0).Bar.SteelArea = Math.Round(_sections(tmpIndex).RStop(0).Bar.SteelArea, 2)
            _sections(tmpIndex).RStop(0).SteelArea = Math.Round(_sections(tmpIndex).RStop(0).Position2 * _sections(tmpIndex).RStop(0).Bar.SteelArea, 2)
            ' With _formType 1 the bottom layer copies the top bar, count and area, so both faces
            ' stay alike.
            If _formType = 1 Then
                _sections(tmpIndex).RSbot(0).Bar = _sections(tmpIndex).RStop(0).Bar
                _sections(tmpIndex).RSbot(0).Position2 = _sections(tmpIndex).RStop(0).Position2
                _sections(tmpIndex).RSbot(0).SteelArea = _sections(tmpIndex).RStop(0).SteelArea
            End If
        Catch
        End Try
        With SectionList

            Dim tmp = .SelectedIndex
            ResetDetailedSection(tmp)
            .SelectedIndex = tmp
        End With
        Me.Invalidate()
    End Sub
    Private Sub CBX_RTop_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RightTopComboBox.Validating
        Try
            Dim rebt As String = sender.Text
            Dim rs As String
            For i = 0 To RightTopComboBox.Items.Count - 1
                rs = RightTopComboBox.Items(i)
                If StrComp(rebt, rs) = 0 Then GoTo Salto
            Next
            rebt = SelectConfigTextByIndex(54)
            rebt = SelectConfigTextByIndex(55)
            Throw New Exception(rebt)
Salto:
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After the shear bar changes, SetAndUpdateCvaluesAndTextBoxes recomputes the cover values
    ''' that depend on it.
    ''' </summary>
    Private Sub CBX_Rv_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValidatedComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim rebt As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        Try
            _sections(tmpIndex).ShearRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), rebt)
            _sections(tmpIndex).ShearRebar.SteelArea = Math.Round(_sections(tmpIndex).ShearRebar.SteelArea, 2)
            SetAndUpdateCvaluesAndTextBoxes(_sections(tmpIndex))
        Catch
        End Try

        Me.Invalidate()
    End Sub
    Private Sub CBX_Rv_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ValidatedComboBox.Validating
        Try
            Dim rebt As String = sender.Text
            Dim rs As String
            For i = 0 To ValidatedComboBox.Items.Count - 1
                rs = ValidatedComboBox.Items(i)
                If StrComp(rebt, rs) = 0 Then GoTo Salto
            Next
            rebt = SelectConfigTextByIndex(57)
            rebt = SelectConfigTextByIndex(51)
            Throw New Exception(rebt)
Salto:
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' There is no conversion check here, because Validated follows only a Validating handler that
    ''' did not cancel, and TXT_RVsH_Validating has already required a non-negative number.
    ''' </summary>
    Private Sub TXT_RVsH_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_RVsH.Validated
        InputErrorProvider.SetError(sender, "")
        Dim unitario As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        _sections(tmpIndex).ShearSpacingHorizontal = sender.Text
        Me.Invalidate()
    End Sub
    Private Sub TXT_RVsV_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_RVsV.Validated
        InputErrorProvider.SetError(sender, "")
        Dim unitario As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        _sections(tmpIndex).ShearSpacingVertical = sender.Text
        Me.Invalidate()
    End Sub
    Private Sub TXT_RVsH_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_RVsH.Validating, TXT_RVsV.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' No Handles clause. The diameter comes from the area as sqrt(4·π·A/π), which reduces to 2·√A,
    ''' so an area of 100 gives 20.
    ''' </summary>
    Private Sub TXT_RV_As_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        InputErrorProvider.SetError(sender, "")
        Dim unitario As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        _sections(tmpIndex).ShearRebar.SteelArea = sender.Text
        Dim d As Double = Math.Sqrt(4 * Math.PI * _sections(tmpIndex).ShearRebar.SteelArea / Math.PI)
        _sections(tmpIndex).ShearRebar.Diameter = d
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Areas below 8 show a message box and are also rejected.
    ''' </summary>
    Private Sub TXT_RV_As_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Try
            ValidateNumber(sender)
            If CDbl(sender.Text) < 8 Then
                Dim mymsg As String = SelectConfigTextByIndex(67)
                MsgBox(mymsg, MsgBoxStyle.OkOnly, SelectConfigTextByIndex(42))
                Throw New Exception(mymsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' LeftPanel is hidden when _sectionIndex is 1. In that case the bottom count follows the top
    ''' count and its box is updated.
    ''' </summary>
    Private Sub TXT_Nrtop_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightTopTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim rebt As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex


        _sections(tmpIndex).RStop(0).Position2 = sender.Text
        If Not LeftPanel.Visible Then
            Try
                _sections(tmpIndex).RSbot(0).Position2 = sender.Text
                NrbotBox.Text = _sections(tmpIndex).RSbot(0).Position2
            Catch ex As Exception
            End Try
        End If


        ResetDetailedSection(tmpIndex)
        Me.Invalidate()
    End Sub
    Private Sub TXT_Nrbot_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrbotBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim rebt As String = sender.Text
        Dim tmpIndex As Integer = SectionList.SelectedIndex
        _sections(tmpIndex).RSbot(0).Position2 = sender.Text
        ResetDetailedSection(tmpIndex)
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Counts below 3 are raised to 3 and written back, so "1" becomes "3". The Integer conversion
    ''' rounds half to even, so "2.5" becomes 2 and is then raised to 3.
    ''' </summary>
    Private Sub TXT_nRtop_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles NrbotBox.Validating, RightTopTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim i As Integer = sender.Text
            If i < 3 Then
                i = 3
                sender.Text = i
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds or refreshes the SectionState in _rebarGroups for one section, then repaints the
    ''' drawing. _rebarGroups only grows here, up to the upper bound of _sections, and each entry is
    ''' created on first use.
    ''' </summary>
    Private Sub ResetDetailedSection(ByRef index As Integer)
        ' UseUserRebars turns the first flag passed below to False, and circle sections turn the
        ' second flag to True.
        Dim myIsNecColumn As Boolean = True
        If _sections(index).UseUserRebars Then
            myIsNecColumn = False
        End If
        Dim myIsLowerElement As Boolean
        Dim maxsup As Integer
        If _rebarGroups.GetUpperBound(0) < _sections.GetUpperBound(0) Then
            maxsup = _sections.GetUpperBound(0)
            ReDim Preserve _rebarGroups(maxsup)
        End If
        If _rebarGroups(index) Is Nothing Then _rebarGroups(index) = New SectionAnalysis.SectionState

        If _sections(index).Type = SectionType.circle Then
            myIsLowerElement = True
        End If

        ' The remaining arguments are fixed values (8, False and 0) plus project-wide code,
        ' concrete, steel and general data.
        _rebarGroups(index).SetFromConcreteSection(_sections(index), 8, myIsNecColumn, myIsLowerElement, False, 0, _isLoaded, ShearDesign.DesignState.Code,
                                             CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DrawPictureBox.Invalidate()

    End Sub

#End Region '----------------propiedades.

End Class
