Partial Public Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

#Region "Initialize"
    ''' <summary>
    ''' Only when this is True does the constructor write the edits back through GetValuesForm after
    ''' the dialog closes.
    ''' </summary>
    Private _confirmed As Boolean = False
    ''' <summary>
    ''' Working code sets, one per SummaryGrid row and per CodeTypeColumn item.
    ''' </summary>
    Private _rows As List(Of SoilCodeSet) = New List(Of SoilCodeSet)
    Private _multiCodeUsages As List(Of StageListHelpers.SoilCodeEntry) = New List(Of StageListHelpers.SoilCodeEntry)
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Builds the form and shows it modally, blocking until it closes. Before showing it, the
    ''' constructor loads the combo lists and the case table, fills _rows from the default code
    ''' sets, and fills the user-code and design-section grids. FocusOnUserCodesB opens the second
    ''' tab first. After ShowDialog returns, changes are applied only if _confirmed is True, and
    ''' then the form is disposed.
    ''' </summary>
    Public Sub New(DSindex As Integer, FocusOnUserCodesB As Boolean)
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.

        For m As Integer = 0 To SoilCodeDefaults.Columns.GetUpperBound(0)
            CodeComboBox.Items.Add(SoilCodeDefaults.Columns(m).Name)
            CodeComboBox2.Items.Add(SoilCodeDefaults.Columns(m).Name)
        Next
        For l As Integer = 0 To SoilCodeDefaults.Columns(0).Cases.Count - 1
            CaseComboBox.Items.Add(SoilCodeDefaults.Columns(0).Cases(l).Name)
            StandardCombo.Items.Add(SoilCodeDefaults.Columns(0).Cases(l).Name)
        Next
        UpdateDSgrid(CountryLookup.DesignSections)
        Try
            ' Clone is called on each default set, and the clones, not the ColumnList entries, are
            ' stored in _rows.
            For Each sc In SoilCodeDefaults.ColumnList
                _rows.Add(sc.Clone)
            Next
        Catch ex As Exception
        End Try
        Try
            UpdateUserCodeUsageFromDS(_rowFlags, CountryLookup.DesignSections, _rows)
        Catch ex As Exception
        End Try
        Try
            UpdateDGRuserCodes(_rows, SummaryGrid)
        Catch ex As Exception

        End Try
        Dim g As Integer
        Try
            g = CountryLookup.DesignSections.GetUpperBound(0)
            ' _rowFlags is sized to the design sections and filled from each section's first stage
            ' before Update_DGR_UserDSnew, which reads it when writing column 0.
            ReDim _rowFlags(g)
            For j As Integer = 0 To g
                _rowFlags(j) = CountryLookup.DesignSections(j).Stages(0).UseMultipleCodes
            Next
        Catch ex As Exception

        End Try
        Try

            Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.Project3D.DesignSections, _rows, True)
            ' This is the highest valid index into CodeTypeColumn, since UpdateUserCombList adds
            ' one item per entry of _rows.
            Dim qs_count As Double = _rows.Count - 1
            For j As Integer = 0 To g
                If CountryLookup.Project3D.DesignSections(j).Stages(0).UseMultipleCodes Then
                    ' Sections that use multiple codes get only their switch set; their column 1
                    ' keeps what Update_DGR_UserDSnew wrote.
                    DesignSectionGrid.Item(0, j).Value = 1
                Else
                    If CountryLookup.Project3D.DesignSections(j).Stages(0).MultCode.Count > 0 Then
                        Dim codeIndex As Integer = CountryLookup.Project3D.DesignSections(j).Stages(0).MultCode(0).CodeIndex
                        ' A stored code index is clamped into 0..qs_count before it indexes the
                        ' combo items; with 4 sets, 7 becomes 3 and -1 becomes 0.
                        codeIndex = Math.Min(Math.Max(codeIndex, 0), qs_count)
                        DesignSectionGrid.Item(1, j).Value = CodeTypeColumn.Items(codeIndex).ToString
                    Else
                        DesignSectionGrid.Item(1, j).Value = CodeTypeColumn.Items(0).ToString
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
        If FocusOnUserCodesB Then
            MainTabs.SelectTab(1)
        End If
        ShowDialog()
        If _confirmed Then
            Try
                GetValuesForm(CountryLookup.DesignSections)
            Catch ex As Exception
            End Try
        End If
        Try
            Dispose()
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "UI"
    ''' <summary>
    ''' Builds the case table for all design sections and fills CaseGrid. It also fills _codeIndexes
    ''' and _caseIndexes, which DGV1_CellContentClick uses to map a clicked row back to its code and
    ''' case.
    ''' </summary>
    Private Sub UpdateDSgrid(ByRef DS_() As SummaryTableBuilder.DesignSection)

        Dim a(,) As String
        Dim d As Integer
        Try
            SummaryTableBuilder.GenerateSoilCodeTableAllDesignSections(DS_, a, True, _codeIndexes, _caseIndexes, _depthIndices, _caseIndexMap)
            Try
                Dim mx2 As Integer = a.GetUpperBound(1)
                d = a.GetUpperBound(0)
                Dim rowi(d) As String
                Dim i2, i3 As Integer
                ' The table is stored column-first: a(i3, i2) is cell i3 of row i2, so each index
                ' of the second dimension becomes one grid row.
                For i2 = 0 To mx2
                    For i3 = 0 To d
                        rowi(i3) = a(i3, i2)
                    Next
                    CaseGrid.Rows.Add(rowi)
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_Exit_Click(sender As Object, e As EventArgs) Handles AddCombinationButton.Click
        ' Hiding a form shown with ShowDialog ends that call in the constructor; _confirmed is not
        ' set here.
        Hide()
    End Sub
    Private Sub DGV1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles CaseGrid.CellContentClick, CaseGrid.CellEnter
        Try
            Dim i1 As Integer = e.RowIndex
            ' A non-negative code index shows that code's case, and the value from
            ' BinaryResources.GetInt(176) hides the case panel. Any other value shows the first
            ' case of the first code.
            If _codeIndexes(i1) >= 0 Then
                UpdateCaseGrid(SoilCodeDefaults.Columns(_codeIndexes(i1)).Cases(_caseIndexes(i1)))
                CaseGroupBox.Visible = True
            ElseIf _codeIndexes(i1) = BinaryResources.GetInt(176) Then
                CaseGroupBox.Visible = False
            Else
                UpdateCaseGrid(SoilCodeDefaults.Columns(0).Cases(0))
                CaseGroupBox.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub UpdateCaseGrid(ByRef SoilCodeCase As SoilCodeCase)
        Dim A(,) As String
        Try
            CaseGrid2.Rows.Clear()
        Catch ex As Exception
        End Try
        Dim mx1 As Integer
        Dim col(0) As String
        Try
            GenerateSoilCodeCaseTableVertical(A, SoilCodeCase, False, "", True, True, True, True, False, True, True, Nothing)
            DescriptionLabel.Text = Win.Langstr1 + SoilCodeCase.Description
            mx1 = A.GetUpperBound(1)
            For ii As Integer = 0 To mx1
                ' Row ii takes A(1, ii) as its value and A(0, ii) as its header.
                col(0) = A(1, ii)
                CaseGrid2.Rows.Add(col)
                CaseGrid2.Rows(ii).HeaderCell.Value = (A(0, ii))

            Next

        Catch ex As Exception
        End Try
    End Sub
    Private Sub CBX_SoilCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CodeComboBox.SelectedIndexChanged
        Dim i As Integer
        Dim i1 As Integer = CodeComboBox.SelectedIndex
        Try
            CaseComboBox.Items.Clear()
            For i = 0 To SoilCodeDefaults.Columns(i1).Cases.Count - 1
                CaseComboBox.Items.Add(SoilCodeDefaults.Columns(i1).Cases(i).Name)
            Next
            ' Selecting index 0 needs at least one case; with no selection or an empty case list
            ' an exception is thrown, and the case list stays cleared.
            CaseComboBox.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
