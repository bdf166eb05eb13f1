Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer


    Public Sub New(ByVal nMat As Integer, ByVal nPage1 As Integer, ByVal UseTableViewB As Boolean, ByVal OptRemoveTabs As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        '''' APPLY LOCALE STRINGS
        InitFormLocale()

        ' UseTableViewB chooses between two constant-based values for the flag, which is read only
        ' when the Add and Apply buttons are set up after the lists are filled.
        If UseTableViewB Then
            _hideEditButtons = NumericConstants.GetInt(1) <> 0
        Else
            _hideEditButtons = NumericConstants.GetInt(0) <> 0
        End If

        'Set directories for steel standard database 
        Try
            ' The folder and file names come from string resources appended to the project folder;
            ' any failure here or in the read ends in the empty catch and leaves the steel name
            ' combo unfilled.
            SteelWorldDir = UnitConversions.ProjectFolder + StringResources.Decode("", 61146)
            _databasePath = SteelWorldDir + StringResources.Decode("", 57765)

            'Read steel names database 
            MaterialRoutines.Material_ReadNamesfromSteelWDatabase(_materialNames, _databasePath)

            ' One combo item is added per name from the database read, in the same order, so a
            ' combo position matches a position in the name array.
            For ii = NumericConstants.GetInt(1) To _materialNames.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
                MaterialComboBox.Items.Add(_materialNames(ii).ToString())
            Next ii

        Catch ex As Exception
        End Try


        Dim i1 As Integer
        'Concrete
        i1 = CountryLookup.Project3D.Concrete.GetUpperBound(NumericConstants.GetInt(1))
        ' Each working array is sized from the project array's upper bound and filled element by
        ' element with Copy_Material; the index array stores each element's project position, so
        ' those rows can later be told apart from rows added in the grid.
        ReDim _concreteMaterials(i1 + NumericConstants.GetInt(0) - 1), _concreteIndices(i1 + NumericConstants.GetInt(0) - 1)
        For i4 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
            MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(i4), _concreteMaterials(i4))
            _concreteIndices(i4) = i4
        Next i4

        'Steel
        i1 = CountryLookup.Project3D.Steel.GetUpperBound(NumericConstants.GetInt(1))
        ' Steel follows the same pattern as concrete, with its own index array.
        ReDim _steelMaterials(i1 + NumericConstants.GetInt(0) - 1)
        ReDim _steelIndices(i1 + NumericConstants.GetInt(0) - 1)
        For i2 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
            MaterialRoutines.Copy_Material(CountryLookup.Project3D.Steel(i2), _steelMaterials(i2))
            _steelIndices(i2) = i2
        Next i2

        'Rebar Steel
        i1 = CountryLookup.Project3D.RebarSteel.GetUpperBound(NumericConstants.GetInt(1))
        ReDim _rebarMaterials(i1 + NumericConstants.GetInt(0) - 1)
        ReDim _rebarIndices(i1 + NumericConstants.GetInt(0) - 1)
        For i4 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
            MaterialRoutines.Copy_Material(CountryLookup.Project3D.RebarSteel(i4), _rebarMaterials(i4))
            _rebarIndices(i4) = i4
        Next i4

        'Materials existing
        Try    'in case of older version 
            'Bolts
            i1 = CountryLookup.Project3D.StructuralMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ' Secondary and supplementary materials each have their own Try, so a missing project
            ' array leaves only that working array unset while the rest of the form still loads.
            ReDim _secondaryMaterials(i1 + NumericConstants.GetInt(0) - 1)
            ReDim _resultIndexes(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(CountryLookup.Project3D.StructuralMaterials(i3), _secondaryMaterials(i3))
                _resultIndexes(i3) = i3
            Next i3
        Catch ex As Exception
        End Try

        Try    'in case of older version 
            i1 = CountryLookup.Project3D.SupplementaryMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim _otherMaterials(i1 + NumericConstants.GetInt(0) - 1)
            ReDim _otherIndices(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(CountryLookup.Project3D.SupplementaryMaterials(i3), _otherMaterials(i3))
                _otherIndices(i3) = i3
            Next i3
        Catch ex As Exception
        End Try

        ' The grids and lists show the working arrays, not the project arrays, so grid edits stay
        ' out of the project until GetMatVals runs.
        Update_DGRS(_concreteMaterials, _steelMaterials, _rebarMaterials)


        Update_LST_Mat(ConcreteList, _concreteMaterials)
        Update_LST_Mat(SteelList, _steelMaterials)
        Update_LST_Mat(RebarList, _rebarMaterials)
        Update_LST_Mat(SecondaryList, _secondaryMaterials)
        Update_LST_Mat(OtherList, _otherMaterials)


        ' Unit labels come from the project's general info and are applied after the data is
        ' shown.
        UpdateMyUnits(CountryLookup.GeneralInfo())

        Try

            MainTabs.SelectedIndex = NumericConstants.GetInt(1)
            ' nPage1 decides which list receives nMat and, with OptRemoveTabs, which tabs are
            ' removed; page 3 removes none. An invalid nMat throws on its own assignment, so that
            ' page's remaining selections and tab removals are skipped.
            Select Case (nPage1)
                Case 0
                    ConcreteList.SelectedIndex = NumericConstants.GetInt(1)

                    SteelList.SelectedIndex = nMat
                    RebarList.SelectedIndex = NumericConstants.GetInt(1)
                    SecondaryList.SelectedIndex = NumericConstants.GetInt(1)
                    OtherList.SelectedIndex = NumericConstants.GetInt(1)
                    If OptRemoveTabs Then
                        Me.MainTabs.TabPages.Remove(Me.SteelTab)
                        Me.MainTabs.TabPages.Remove(Me.RebarTab)
                    End If
                Case 1
                    ConcreteList.SelectedIndex = nMat
                    SteelList.SelectedIndex = NumericConstants.GetInt(1)
                    RebarList.SelectedIndex = NumericConstants.GetInt(1)
                    SecondaryList.SelectedIndex = NumericConstants.GetInt(1)
                    OtherList.SelectedIndex = NumericConstants.GetInt(1)
                    If OptRemoveTabs Then
                        Me.MainTabs.TabPages.Remove(Me.ConcreteTab)
                        Me.MainTabs.TabPages.Remove(Me.RebarTab)
                        Me.MainTabs.TabPages.Remove(Me.ColumnTab)
                    End If
                Case 2
                    ConcreteList.SelectedIndex = NumericConstants.GetInt(1)
                    SteelList.SelectedIndex = NumericConstants.GetInt(1)
                    RebarList.SelectedIndex = nMat
                    SecondaryList.SelectedIndex = NumericConstants.GetInt(1)
                    OtherList.SelectedIndex = NumericConstants.GetInt(1)
                    If OptRemoveTabs Then
                        Me.MainTabs.TabPages.Remove(Me.SteelTab)
                        Me.MainTabs.TabPages.Remove(Me.ConcreteTab)
                        Me.MainTabs.TabPages.Remove(Me.ColumnTab)
                    End If
                Case 3
                    ConcreteList.SelectedIndex = NumericConstants.GetInt(1)
                    SteelList.SelectedIndex = NumericConstants.GetInt(1)
                    RebarList.SelectedIndex = NumericConstants.GetInt(1)
                    SecondaryList.SelectedIndex = nMat
                    OtherList.SelectedIndex = NumericConstants.GetInt(1)
                Case 4
                    ConcreteList.SelectedIndex = NumericConstants.GetInt(1)
                    SteelList.SelectedIndex = NumericConstants.GetInt(1)
                    RebarList.SelectedIndex = NumericConstants.GetInt(1)
                    SecondaryList.SelectedIndex = NumericConstants.GetInt(1)
                    OtherList.SelectedIndex = nMat
                    If OptRemoveTabs Then
                        Me.MainTabs.TabPages.Remove(Me.SteelTab)
                        Me.MainTabs.TabPages.Remove(Me.ConcreteTab)
                        Me.MainTabs.TabPages.Remove(Me.RebarTab)
                    End If
            End Select
        Catch MyExep As Exception
        End Try

        ' With OptRemoveTabs set, the GFRP tab is removed whatever nPage1 is; this constructor
        ' never fills the GFRP list.
        If OptRemoveTabs Then
            Me.MainTabs.TabPages.Remove(Me.GfrpTab)
        End If


        ConcreteStandardBox.SelectedIndex = NumericConstants.GetInt(1)
        ConcreteUnits.SelectedIndex = NumericConstants.GetInt(1)

        ' Visibility changes only when the flag is False, while Enabled is set on both buttons
        ' every time.
        If Not _hideEditButtons Then
            AddButton.Visible = NumericConstants.GetInt(1) <> 0
            ApplyButton.Visible = NumericConstants.GetInt(1) <> 0
        End If
        AddButton.Enabled = NumericConstants.GetInt(1) <> 0
        ApplyButton.Enabled = NumericConstants.GetInt(1) <> 0

        ' ShowDialog blocks until the OK or Cancel handler hides the form; hiding a modal form
        ' ends ShowDialog, so execution then continues below.
        Me.ShowDialog()

        ' Only the OK handler sets GetVals; after that, the working arrays are written back to the
        ' project and all design sections are reset against the new materials.
        If GetVals Then
            Call GetMatVals()
            Call SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
        End If

        ' The form is not shown again after this point, so it is disposed here and any error is
        ' ignored.
        Try

            MyBase.Dispose()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Callers pass concrete, steel and rebar in that order, but the steel grid is redrawn first.
    ''' </summary>
    Private Sub Update_DGRS(ByRef a() As MaterialRoutines.Material, ByRef b() As MaterialRoutines.Material, ByRef c() As MaterialRoutines.Material)
        Update_DGR_Steel(b)
        Update_DGR_Conc(a)
        Update_DGR_RebarSteel(c)
    End Sub
    ''' <summary>
    ''' Rebuilds the steel grid: it clears the rows, then adds one row per working material with its
    ''' index as the row header and its name, stresses, elastic modulus and unit weight in four
    ''' columns. A failure partway leaves only the rows added so far.
    ''' </summary>
    Private Sub Update_DGR_Steel(ByRef a() As MaterialRoutines.Material)
        Try
            SteelGrid.Rows.Clear()
        Catch ex As Exception
        End Try
        Try
            For i As Integer = NumericConstants.GetInt(1) To a.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
                SteelGrid.Rows.Add()
                SteelGrid.Rows(i).HeaderCell.Value = i.ToString()

                SteelGrid.Item(NumericConstants.GetInt(1), i).Value = a(i).Name
                SteelGrid.Item(NumericConstants.GetInt(0), i).Value = a(i).Stresses
                SteelGrid.Item(NumericConstants.GetInt(3), i).Value = a(i).ElasticModulus
                SteelGrid.Item(NumericConstants.GetInt(2), i).Value = a(i).UnitWeight
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Follows the steel grid pattern for concrete, with a fifth column for the secondary strength.
    ''' </summary>
    Private Sub Update_DGR_Conc(ByRef a() As MaterialRoutines.Material)
        Try
            ConcreteGrid.Rows.Clear()
        Catch ex As Exception
        End Try
        Try
            For i As Integer = NumericConstants.GetInt(1) To a.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
                ConcreteGrid.Rows.Add()
                ConcreteGrid.Rows(i).HeaderCell.Value = i.ToString()
                ConcreteGrid.Item(NumericConstants.GetInt(1), i).Value = a(i).Name
                ConcreteGrid.Item(NumericConstants.GetInt(0), i).Value = a(i).CompressiveStrength
                ConcreteGrid.Item(NumericConstants.GetInt(3), i).Value = a(i).UnitWeight
                ConcreteGrid.Item(NumericConstants.GetInt(2), i).Value = a(i).ElasticModulus
                ConcreteGrid.Item(NumericConstants.GetInt(15), i).Value = a(i).SecondaryStrength
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Update_DGR_RebarSteel(ByRef a() As MaterialRoutines.Material)
        Try
            For i As Integer = NumericConstants.GetInt(1) To a.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills the section grid with one row per stress-strain point of a single material. The loop
    ''' runs to the upper bound of Stresses, so Strains, UltimateStresses and ReferenceStresses must
    ''' be at least that long, or the empty catch ends the fill early.
    ''' </summary>
    Private Sub Update_DGR_SteelM(ByRef a As MaterialRoutines.Material)
        Try
            SectionGrid.Rows.Clear()
        Catch ex As Exception
        End Try


        Try
            For i As Integer = NumericConstants.GetInt(1) To a.Stresses.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
                SectionGrid.Rows.Add()
                SectionGrid.Rows(i).HeaderCell.Value = (i + NumericConstants.GetInt(0)).ToString()

                SectionGrid.Item(NumericConstants.GetInt(1), i).Value = a.Strains(i)
                SectionGrid.Item(NumericConstants.GetInt(0), i).Value = a.Stresses(i)
                SectionGrid.Item(NumericConstants.GetInt(3), i).Value = a.UltimateStresses(i)

                ' A reference stress at or below the threshold is shown as fixed placeholder text
                ' instead of its number.
                If a.ReferenceStresses(i) > NumericConstants.GetDouble(8) Then
                    SectionGrid.Item(NumericConstants.GetInt(2), i).Value = a.ReferenceStresses(i)
                Else
                    SectionGrid.Item(NumericConstants.GetInt(2), i).Value = StringResources.Decode("", 63021)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' GetVals is the only flag the constructor reads after ShowDialog returns to decide whether to
    ''' apply the edits.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        'Call the Result

        GetVals = NumericConstants.GetInt(0) <> 0
        ' Hiding the modal form ends ShowDialog and returns control to the constructor.
        Hide()
    End Sub
    ''' <summary>
    ''' Cancel only hides the form and leaves GetVals as it was, so nothing is written back unless
    ''' GetVals was already set.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Hide()
    End Sub





    ''' <summary>
    ''' Copies every working array back into the project. Each project array is resized with ReDim
    ''' Preserve to the working array's size, so rows added or deleted in the grids change the
    ''' project's count, and then each element is copied over. Each category has its own Try, so a
    ''' failing array does not stop the others.
    ''' </summary>
    Private Sub GetMatVals()
        Try

            Dim i1 As Integer = _steelMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim Preserve CountryLookup.Project3D.Steel(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(_steelMaterials(i3), CountryLookup.Project3D.Steel(i3))
            Next i3

        Catch ex As Exception

        End Try


        Try

            Dim i1 As Integer = _concreteMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim Preserve CountryLookup.Project3D.Concrete(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(_concreteMaterials(i3), CountryLookup.Project3D.Concrete(i3))
            Next i3

        Catch ex As Exception

        End Try

        Try

            Dim i1 As Integer = _rebarMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim Preserve CountryLookup.Project3D.RebarSteel(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(_rebarMaterials(i3), CountryLookup.Project3D.RebarSteel(i3))
            Next i3

        Catch ex As Exception

        End Try

        Try
            Dim i1 As Integer = _secondaryMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim Preserve CountryLookup.Project3D.StructuralMaterials(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(_secondaryMaterials(i3), CountryLookup.Project3D.StructuralMaterials(i3))
            Next i3

        Catch ex As Exception
        End Try

        Try
            Dim i1 As Integer = _otherMaterials.GetUpperBound(NumericConstants.GetInt(1))
            ReDim Preserve CountryLookup.Project3D.SupplementaryMaterials(i1 + NumericConstants.GetInt(0) - 1)
            For i3 = NumericConstants.GetInt(1) To i1 Step NumericConstants.GetInt(0)
                MaterialRoutines.Copy_Material(_otherMaterials(i3), CountryLookup.Project3D.SupplementaryMaterials(i3))
            Next i3

        Catch ex As Exception

        End Try

        ' GFRP laminates are copied back as a whole list through the library's own copy routine.
        Try
            MaterialLibrary.Laminate.CopyList(_gfrpMaterials, CountryLookup.Project3D.GFRP_Materials)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the user adds a steel row in the grid. It grows the working array and the index
    ''' array together, seeds the new element from the current last one and gives it a fixed prefix
    ''' plus its index as a name, so the new row is not blank.
    ''' </summary>
    Private Sub DGR_Steel_AddRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles SteelGrid.UserAddedRow

        'Add this row
        Dim i1 As Integer = _steelMaterials.GetUpperBound(NumericConstants.GetInt(1))
        Dim i2 As Integer = i1 + NumericConstants.GetInt(0)
        ReDim Preserve _steelMaterials(i2 + NumericConstants.GetInt(0) - 1), _steelIndices(i2 + NumericConstants.GetInt(0) - 1)

        _steelMaterials(i2) = _steelMaterials(i1)
        ' -1 stands in place of a project position, marking an element that has no counterpart in
        ' the project array.
        _steelIndices(i2) = -1

        Try
            _steelMaterials(i2).Name = StringResources.Decode("", 62561) & i2
            Update_DGR_SteelRow(_steelMaterials(i2), i2)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes one material into an existing steel grid row, using the same columns as the full grid
    ''' fill.
    ''' </summary>
    Private Sub Update_DGR_SteelRow(ByRef a As MaterialRoutines.Material, ByVal b As Integer)
        Try

            SteelGrid.Rows(b).HeaderCell.Value = b.ToString()

            SteelGrid.Item(NumericConstants.GetInt(1), b).Value = a.Name
            SteelGrid.Item(NumericConstants.GetInt(0), b).Value = a.Stresses
            SteelGrid.Item(NumericConstants.GetInt(3), b).Value = a.ElasticModulus
            SteelGrid.Item(NumericConstants.GetInt(2), b).Value = a.UnitWeight
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks an edited steel cell before it is accepted. An empty name in column 0 is replaced
    ''' with default text; columns 1 to 3 must parse as numbers no smaller than num.
    ''' </summary>
    Private Sub DGR_Steel_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles SteelGrid.CellValidating
        Dim num As Double = NumericConstants.GetDouble(8)
        Try
            Dim i As Integer = e.ColumnIndex
            Dim j As Integer = e.RowIndex
            ' The cell value is read late-bound through CallByName, using a property name taken
            ' from the string resources.
            Dim str As String = CallByName(sender(i, j), StringResources.Decode("", 58044), CallType.Get).ToString()
            Select Case i
                Case 0
                    If str = "" Then
                        str = StringResources.Decode("", 63044)
                    End If
                    SteelGrid.Item(i, j).Value = str
                Case 1
                    ' Setting e.Cancel keeps the user in the cell, and the thrown exception only
                    ' jumps to the empty catch. Text that CDbl cannot parse throws before e.Cancel
                    ' is set, so that edit ends in the catch without being cancelled.
                    If CDbl(str) < num Then
                        e.Cancel = NumericConstants.GetInt(0) <> 0
                        Throw New System.Exception()
                    End If
                Case 2
                    If CDbl(str) < num Then
                        e.Cancel = NumericConstants.GetInt(0) <> 0
                        Throw New System.Exception()
                    End If
                Case 3
                    If CDbl(str) < num Then
                        e.Cancel = NumericConstants.GetInt(0) <> 0
                        Throw New System.Exception()
                    End If
            End Select
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' After validation, copies the accepted cell text into the working steel array, using the grid
    ''' row as the array index; the grid rows and the array must therefore stay in the same order.
    ''' </summary>
    Private Sub DGR_Steel_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SteelGrid.CellValidated
        Try
            Dim i As Integer = e.ColumnIndex
            Dim j As Integer = e.RowIndex
            Dim str As String = CallByName(sender(i, j), StringResources.Decode("", 63015), CallType.Get).ToString()
            Select Case i
                Case 0
                    _steelMaterials(j).Name = str
                Case 1
                    ' This column sets only one entry of the Stresses array.
                    _steelMaterials(j).Stresses(NumericConstants.GetInt(1)) = CDbl(str)
                Case 2
                    _steelMaterials(j).ElasticModulus = CDbl(str)
                Case 3
                    _steelMaterials(j).UnitWeight = CDbl(str)
            End Select
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Cancels the deletion when a count read from the grid is at or below a limit, so a minimum
    ''' number of rows always remains. Otherwise it removes the material and its index entry at the
    ''' deleted row's position, keeping both arrays aligned with the grid.
    ''' </summary>
    Private Sub DGR_Steel_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles SteelGrid.UserDeletingRow
        Try
            ' The count comes from two nested late-bound property reads whose names are stored as
            ' string resources.
            Dim i1 As Integer = CInt(CallByName(CallByName(sender, StringResources.Decode("", 61386), CallType.Get), StringResources.Decode("", 58457), CallType.Get) - NumericConstants.GetInt(0))

            If i1 <= NumericConstants.GetInt(1) Then

                e.Cancel = NumericConstants.GetInt(0) <> 0
            Else

                i1 = e.Row.Index
                MaterialRoutines.Delete_Material(_steelMaterials, i1)
                GeometryHelpers.Array_RemoveItem(_steelIndices, i1)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles a point added to the section grid for the selected steel, and acts only while
    ''' _isLoaded is False.
    ''' </summary>
    Private Sub DGR_SteelM_AddRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles SectionGrid.UserAddedRow
        'Add this row

        If Not _isLoaded Then

            Dim j As Integer = SteelList.SelectedIndex

            Dim i2 As Integer = _steelMaterials(j).Strains.GetUpperBound(NumericConstants.GetInt(1))

            ' Each material holds a capped number of points. At the cap, the new grid row is
            ' removed again if the grid has grown past that size, and nothing is added to the
            ' arrays.
            If i2 >= NumericConstants.GetInt(19) Then

                i2 = SectionGrid.Rows.Count - NumericConstants.GetInt(0)

                If i2 > NumericConstants.GetInt(19) Then
                    SectionGrid.Rows.RemoveAt(i2)
                End If
                Exit Sub

            Else
                'Add this row
                i2 = i2 + NumericConstants.GetInt(0)
                ' All four point arrays grow together and keep the same length, which the section
                ' grid fill relies on.
                ReDim Preserve _steelMaterials(j).Strains(i2 + NumericConstants.GetInt(0) - 1)
                ReDim Preserve _steelMaterials(j).Stresses(i2 + NumericConstants.GetInt(0) - 1)
                ReDim Preserve _steelMaterials(j).ReferenceStresses(i2 + NumericConstants.GetInt(0) - 1)
                ReDim Preserve _steelMaterials(j).UltimateStresses(i2 + NumericConstants.GetInt(0) - 1)

                ' After the first point, a new point starts as a copy of the previous one, so the
                ' user edits real values instead of defaults.
                If i2 > NumericConstants.GetInt(1) Then
                    _steelMaterials(j).Strains(i2) = _steelMaterials(j).Strains(i2 - NumericConstants.GetInt(0))
                    _steelMaterials(j).Stresses(i2) = _steelMaterials(j).Stresses(i2 - NumericConstants.GetInt(0))
                    _steelMaterials(j).ReferenceStresses(i2) = _steelMaterials(j).ReferenceStresses(i2 - NumericConstants.GetInt(0))
                    _steelMaterials(j).UltimateStresses(i2) = _steelMaterials(j).UltimateStresses(i2 - NumericConstants.GetInt(0))
                End If
                ' The row write has its own Try, so a failure here leaves the arrays already
                ' grown.
                Try
                    Update_DGR_SteelMRow(_steelMaterials(j), i2)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes one point into a section grid row, applying the same placeholder threshold as the
    ''' full fill with its branches swapped.
    ''' </summary>
    Private Sub Update_DGR_SteelMRow(ByRef a As MaterialRoutines.Material, ByVal b As Integer)
        Try
            SectionGrid.Rows(b).HeaderCell.Value = (b + NumericConstants.GetInt(0)).ToString()
            SectionGrid.Item(NumericConstants.GetInt(1), b).Value = a.Strains(b)
            SectionGrid.Item(NumericConstants.GetInt(0), b).Value = a.Stresses(b)
            SectionGrid.Item(NumericConstants.GetInt(3), b).Value = a.UltimateStresses(b)

            If a.ReferenceStresses(b) <= NumericConstants.GetDouble(8) Then
                SectionGrid.Item(NumericConstants.GetInt(2), b).Value = StringResources.Decode("", 60783)
            Else
                SectionGrid.Item(NumericConstants.GetInt(2), b).Value = a.ReferenceStresses(b)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
