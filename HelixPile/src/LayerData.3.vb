Partial Public Class LayerData
    Inherits System.Windows.Forms.Form

#Region "Other Form PROPERTIES"

    ''' <summary>
    ''' Hiding rather than closing ends ShowDialog in the constructor, which then sees GetVals and
    ''' copies the results back.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Copies the dialog's results into the project. Layer sections are read first. When Reload is
    ''' set, the code then reconciles the boring index, writes the SPT and CPT choices to the parent
    ''' section and its linked sections, may enable FE Ko conditions, and stores the Su tags. It
    ''' then clamps out-of-range boring indices and finally resets all design sections. Each step
    ''' has its own Try, so one failure does not stop the rest.
    ''' </summary>
    Private Sub GetForm(ByRef Reload As Boolean)
        Try
            Call GetLayerSections(1)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & StringResources.Decode("", 60022))
        End Try

        If Reload Then
            Dim RP As Integer
            Try


                ' The stored BoringIndex counts from one, like the list box offset by one. The
                ' user is asked only when the two differ and CheckDSisParent passes; answering Yes
                ' adopts the boring selected in the list.
                If CountryLookup.Project3D.DesignSections(_designSectionIndex).BoringIndex <> Me.BoringListBox.SelectedIndex + 1 AndAlso SummaryTableBuilder.CheckDSisParent(CountryLookup.Project3D.DesignSections, _designSectionIndex) Then

                    If MsgBox("The boring number for the containing design section  " & _designSectionIndex & " DesignSectionS , " & CountryLookup.Project3D.DesignSections(_designSectionIndex).Name & "  =" & CountryLookup.Project3D.DesignSections(_designSectionIndex).BoringIndex & ", does not match the open boring index " & Me.BoringListBox.SelectedIndex + 1 & " !  Is this OK? ", MsgBoxStyle.YesNo, UnitConversions.AppTitle & StringResources.Decode("", 62908)) = MsgBoxResult.Yes Then
                        CountryLookup.Project3D.DesignSections(_designSectionIndex).BoringIndex = Me.BoringListBox.SelectedIndex + 1
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                ' The SPT choice is written to the parent section, not to the one being edited.
                RP = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, _designSectionIndex)
                ' Example: with selected entry 3, index 2 is stored; with 5 records, a stored 7 is
                ' cut to 4 by Math.Min. Only the upper end is clamped.
                CountryLookup.Project3D.DesignSections(RP).SPTindex = Me.SptCombo.SelectedIndex - 1
                CountryLookup.Project3D.DesignSections(RP).SPTindex = Math.Min(CountryLookup.Project3D.DesignSections(RP).SPTindex, CountryLookup.Project3D.SptRecords.Count - 1)

                ' Sections that pass the LinkToDesignSection test against RP inherit the parent's
                ' SPT index, so linked sections stay in step.
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                    If CountryLookup.Project3D.DesignSections(i).LinkToDesignSection And CountryLookup.Project3D.DesignSections(i).LinkToDesignSection > 0 = RP Then
                        CountryLookup.Project3D.DesignSections(i).SPTindex = CountryLookup.Project3D.DesignSections(RP).SPTindex
                    End If
                Next i
            Catch ex As Exception

            End Try
            Try
                ' RP comes from the previous block and stays 0 if that block failed. Or evaluates
                ' both RecommendApplyFEMko calls, but AndAlso means the question is asked only
                ' when FE is used and Ko conditions are not yet on.
                If (CountryLookup.Project3D.DesignSections(_designSectionIndex).RecommendApplyFEMko(CountryLookup.Project3D.Borings) Or CountryLookup.Project3D.DesignSections(RP).RecommendApplyFEMko(CountryLookup.Project3D.Borings)) AndAlso (CountryLookup.Project3D.DesignSections(_designSectionIndex).UseFE Or CountryLookup.Project3D.DesignSections(RP).UseFE) AndAlso Not CountryLookup.Project3D.DesignSections(_designSectionIndex).FEMenableK0Conditions AndAlso MsgBox("Lateral earth pressures (Ko) are recommended to be applied from the Finite Element Analysis Result.  Would you like to apply this effect?" & vbCrLf & "Note: Enalbing this effect may provide t-z and p-y curves similar to curves provided using Finite Element Results.", MsgBoxStyle.YesNo, UnitConversions.AppTitle & StringResources.Decode("", 61297)) = MsgBoxResult.Yes Then
                    CountryLookup.Project3D.DesignSections(_designSectionIndex).FEMenableK0Conditions = True
                End If
            Catch ex As Exception

            End Try

            Try
                ' Recomputed here so the CPT write does not depend on the SPT block having
                ' succeeded; the pattern mirrors the SPT block.
                RP = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, _designSectionIndex)
                CountryLookup.Project3D.DesignSections(RP).CPTindex = Me.CptCombo.SelectedIndex - 1
                CountryLookup.Project3D.DesignSections(RP).CPTindex = Math.Min(CountryLookup.Project3D.DesignSections(RP).CPTindex, CountryLookup.Project3D.CptRecords.Count - 1)
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                    If CountryLookup.Project3D.DesignSections(i).LinkToDesignSection And CountryLookup.Project3D.DesignSections(i).LinkToDesignSection > 0 = RP Then
                        CountryLookup.Project3D.DesignSections(i).CPTindex = CountryLookup.Project3D.DesignSections(RP).CPTindex
                    End If
                Next i
            Catch ex As Exception

            End Try

            Try

                ' A fresh list is assigned before the copy, so the parent's tags do not share the
                ' form's _boringNames list.
                CountryLookup.Project3D.DesignSections(RP).SuProfileTags = New List(Of String)
                CountryLookup.Project3D.DesignSections(RP).SuProfileTags.AddRange(Me._boringNames)
            Catch ex As Exception

            End Try
            Try
                ''If one of the loaded SoilProfiles has a BoringIndex that is greater than the number of Borings that exist
                Dim NumBorings As Integer = CountryLookup.Project3D.Borings.Count - 1
                Dim SS As String = ""
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                    ' Example: with 4 borings, NumBorings is 3, and a section whose BoringIndex is
                    ' 5 is set to 3. SS is overwritten on each hit, so only the last offending
                    ' section is reported.
                    If CountryLookup.Project3D.DesignSections(i).BoringIndex > NumBorings Then
                        SS = "Design Section #" & CountryLookup.Project3D.DesignSections(i).Name & " SoilProfile has BoringIndex =" & CountryLookup.Project3D.DesignSections(i).BoringIndex & ", but # of borings=" & NumBorings
                        CountryLookup.Project3D.DesignSections(i).BoringIndex = NumBorings
                    End If
                Next i

                If SS <> "" Then
                    MsgBox(SS, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & StringResources.Decode("", 59947))
                End If
            Catch ex As Exception

            End Try
            ' Runs last, after every index and tag above has been written.
            CountryLookup.Project3D.ResetALLDesignSections()
        End If
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' GetVals stays unset, so the constructor skips GetForm and the project is left as it was.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Puts the unit label text into three labels and appends it to the name column header. Each
    ''' call appends again, so the header grows if this runs more than once.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal Unit As ProjectInfoHelper.ProjectInfo2)
        Dim NewOffice As Integer = Unit.UnitSystem
        Dim Oldoffice = Unit.UnitSystem
        ThicknessLabel.Text = Unit.Panel
        DepthLabel.Text = Unit.Panel
        NameLabel.Text = Unit.Panel

        NameColumn.HeaderText = NameColumn.HeaderText & StringResources.Decode("", 61879) & Unit.Panel & StringResources.Decode("", 60718)
    End Sub

#End Region

#Region "Public SoilLayer INITIALIZATION"
    ''' <summary>
    ''' Builds the four table columns, then fills the list box, coordinates, grid and soil combo for
    ''' boring BoringNo. Only the elevation column gets an explicit data type; the others accept
    ''' whatever AddLDATArow puts in them.
    ''' </summary>
    Public Sub InitializeLayerForm(i As Integer, BoringNo As Integer)
        Dim NewColBH As DataColumn = New DataColumn()
        Dim NewColSoil As DataColumn = New DataColumn()
        Dim NewColOCR As DataColumn = New DataColumn()
        Dim NewColKo As DataColumn = New DataColumn()
        NewColBH.ColumnName = StringResources.Decode("", 61770)
        NewColBH.DataType = Type.GetType(StringResources.Decode("", 62770))
        NewColSoil.ColumnName = StringResources.Decode("", 62171)
        NewColOCR.ColumnName = StringResources.Decode("", 58305)
        NewColKo.ColumnName = StringResources.Decode("", 60655)
        NewColSoil.AllowDBNull = True
        NewColBH.AllowDBNull = True
        NewColOCR.AllowDBNull = True
        NewColKo.AllowDBNull = True

        _layerTable.Columns.Add(NewColBH)
        _layerTable.Columns.Add(NewColSoil)
        _layerTable.Columns.Add(NewColOCR)
        _layerTable.Columns.Add(NewColKo)

        ' Layer 0 is skipped: with 4 layers, kd is 3 and rows are made for layers 1 to 3.
        Dim kd = CountryLookup.Project3D.Borings(BoringNo).Layers.Count - 1
        SurfaceLineModule.LayerCounter = CountryLookup.Project3D.Borings.Count - 1

        CountryLookup.Project3D.Borings(0).CopyTo(CountryLookup.Project3D.Borings, _boringList)
        ' Boring 0 is not listed, so list item n is _boringList(n + 1); this is why every handler
        ' adds one to SelectedIndex.
        For j As Integer = 1 To CountryLookup.Project3D.Borings.Count - 1
            BoringListBox.Items.Add(_boringList(j).Name)
        Next
        Me.XCoordinateTextBox.Text = _boringList(BoringNo).X
        Me.YCoordinateTextBox.Text = _boringList(BoringNo).Y
        Me.MaxValueBox.Text = _boringList(BoringNo).Z
        For j As Integer = 1 To kd
            AddLDATArow(_boringList(BoringNo).Layers(j).EL, CountryLookup.Project3D.Sleeves(_boringList(BoringNo).Layers(j).SoilTypeIndex).
                        Name, _boringList(BoringNo).Layers(j).OCR, _boringList(BoringNo).Layers(j).Ko)
            _layerTable.AcceptChanges()
        Next
        LayerGrid.DataSource = _layerTable
        ' The grid is read-only; values change through the text boxes and their Validated
        ' handlers.
        LayerGrid.ReadOnly = True

        LayerComboBox.Items.Clear()
        ' Combo item p - 1 corresponds to sleeve p, the mapping SoilListEnter relies on when it
        ' stores SoilTypeIndex.
        For p As Integer = 1 To CountryLookup.Project3D.Sleeves.Count - 1
            LayerComboBox.Items.Add(CountryLookup.Project3D.Sleeves(p).Name)
        Next
        ' Grid row 0 is layer 1, matching the text boxes loaded from Layers(1) below.
        _layerIndex = 0

        Me.ElevationBox.Text = CountryLookup.Project3D.Borings(BoringNo).Layers(1).EL
        Me.OcrBox.Text = CountryLookup.Project3D.Borings(BoringNo).Layers(1).OCR
        Me.KoTextBox.Text = CountryLookup.Project3D.Borings(BoringNo).Layers(1).Ko

    End Sub
    ''' <summary>
    ''' Rebuilds the table rows for boring BoreNo inside BeginLoadData and EndLoadData, which
    ''' suspend notifications during the bulk load. If a layer fails, the message names its row, and
    ''' rows added before it stay.
    ''' </summary>
    Private Sub UpdateLayerGrid(Layer As Integer, BoreNo As Integer, NewSoilLayers As Integer)
        _layerTable.BeginLoadData()

        _layerTable.Rows.Clear()
        Dim NumRows = _boringList(BoreNo).Layers.Count - 1
        Me.XCoordinateTextBox.Text = _boringList(BoreNo).X
        Me.YCoordinateTextBox.Text = _boringList(BoreNo).Y
        Me.MaxValueBox.Text = _boringList(BoreNo).Z
        LayerGrid.ReadOnly = False

        Dim i As Integer
        Try
            For i = 1 To NumRows
                _layerTable.BeginInit()
                Me.AddLDATArow(_boringList(BoreNo).Layers(i).EL, CountryLookup.Project3D.Sleeves(_boringList(BoreNo).Layers(i).SoilTypeIndex).
                            Name, _boringList(BoreNo).Layers(i).OCR, _boringList(BoreNo).Layers(i).Ko)
            Next
        Catch ex As Exception
            MsgBox(StringResources.Decode("", 61447) & i & StringResources.Decode("", 59131) & ex.ToString, MsgBoxStyle.OkOnly)
        End Try
        _layerTable.EndLoadData()
        LayerGrid.ReadOnly = False
    End Sub
    ''' <summary>
    ''' Appends one row in column order elevation, soil name, OCR, Ko and commits it at once. It
    ''' always ends with the grid read-only.
    ''' </summary>
    Public Sub AddLDATArow(MyEL As Double, MySoilName As String, MyOCR As Double, MyKo As Double)

        Dim row As DataRow = _layerTable.NewRow

        Try
            Me.LayerGrid.ReadOnly = False
        Catch ex As Exception
        End Try

        row(0) = MyEL
        row(1) = MySoilName
        row(2) = MyOCR
        row(3) = MyKo
        _layerTable.Rows.Add(row)
        _layerTable.AcceptChanges()
        LayerGrid.ReadOnly = True
    End Sub
    Private Sub DataGrid1_Navigate(sender As Object, ne As System.Windows.Forms.NavigateEventArgs) Handles LayerGrid.Navigate

    End Sub
    Private Sub myDataGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerGrid.CurrentCellChanged
    End Sub

    ''' <summary>
    ''' On a cell hit, copies that row's elevation into ElevationBox and makes the row the current
    ''' layer for the validated handlers. It then selects the matching soil name in LayerComboBox.
    ''' </summary>
    Private Sub myDataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LayerGrid.MouseDown
        Dim myGrid As DataGrid = sender

        Dim ht As DataGrid.HitTestInfo = myGrid.HitTest(e.X, e.Y)
        Dim mystr As String = vbCrLf & " location: "
        Dim x As Integer = e.X
        Dim y As Integer = e.Y
        Select Case ht.Type
            Case DataGrid.HitTestType.None
                mystr &= " the grid's empty area"
            Case DataGrid.HitTestType.Cell
                mystr = mystr & StringResources.Decode("", 62440) & ht.Row & StringResources.Decode("", 63056) & ht.Column
                Dim Elevation As Integer = ht.Column
                Dim LayerNo As Integer = ht.Row

                Me.ElevationBox.Text = LayerGrid.Item(LayerNo, 0)
                _layerIndex = LayerNo

                Try
                    Dim SelectedSoilName As String = CStr(LayerGrid.Item(LayerNo, 1))

                    ' The name is compared in upper case and case-insensitively. Errors are
                    ' swallowed, for example when CStr gets a DBNull cell, so the elevation and
                    ' layer index are still set.
                    For SP As Integer = 1 To EarthPressure.LayerCount
                        If (StrComp(SelectedSoilName.ToUpper, LayerComboBox.Items(SP - 1).ToString, CompareMethod.Text) = 0) Then
                            LayerComboBox.Text = LayerComboBox.Items(SP - 1)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            Case DataGrid.HitTestType.ColumnHeader
                mystr &= " at column " & ht.Column
            Case DataGrid.HitTestType.RowHeader
                mystr &= " at row " & ht.Row
            Case DataGrid.HitTestType.ColumnResize
                mystr &= " at " & ht.Column
            Case DataGrid.HitTestType.RowResize
                mystr &= " at row resize " & ht.Row
            Case DataGrid.HitTestType.Caption
                mystr &= StringResources.Decode("", 58965)
            Case DataGrid.HitTestType.ParentRows
                mystr &= StringResources.Decode("", 58437)
        End Select
    End Sub
#End Region
#Region "This is some 'testing' CODE"
    ''' <summary>
    ''' Checks the control's Tag, not its Text: the value must be non-zero, numeric and not
    ''' negative. Each failure throws, and callers show the message through InputErrorProvider.
    ''' </summary>
    Private Sub ValidatePositiveNumber(tb As Object)
        If CallByName(tb.Tag, StringResources.Decode("", 62704), CallType.Get) = 0 Then Throw New System.Exception(StringResources.Decode("", 59094))

        Dim num = IsNumeric(CStr(tb.Tag))
        If Not num Then
            Throw New System.Exception(StringResources.Decode("", 61637))
        End If

        If num AndAlso (CLng(tb.Tag) < 0) Then
            Throw New System.Exception(StringResources.Decode("", 62906))
        End If
    End Sub
#End Region
End Class
