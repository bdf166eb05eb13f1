Imports System.Windows.Forms
Imports System.Xml
Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The strain-point handler for the section grid acts only while this stays False.
    ''' </summary>
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' Checked once the lists are filled, to decide whether the Add and Apply buttons change
    ''' visibility.
    ''' </summary>
    Private _hideEditButtons As Boolean = True
    ''' <summary>
    ''' Working copy of the project's GFRP laminates; edits stay here until GetMatVals copies the
    ''' list back.
    ''' </summary>
    Private _gfrpMaterials As New System.Collections.Generic.List(Of MaterialLibrary.Laminate)
    ''' <summary>
    ''' Filled in order beside _gfrpMaterials, holding each laminate's original list position.
    ''' </summary>
    Private _gfrpIndices As New System.Collections.Generic.List(Of Integer)


#Region "load Controls"

    ''' <summary>
    ''' Builds the controls, applies the locale text and records the form's controls into the given
    ''' XML element; this constructor does not show the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        AddControlFormToXml(Me, xDoc, node)
    End Sub


    ''' <summary>
    ''' Builds, shows and applies the dialog in a single call: ShowDialog blocks, so the project is
    ''' updated only after the user closes the form.
    ''' </summary>
    Public Sub New(nMat As Integer, nPage1 As Integer, UseTableViewB As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' UseTableViewB True sets the flag False, which leads to Add and Apply being hidden below.
        If UseTableViewB Then
            _hideEditButtons = False
        Else
            _hideEditButtons = True
        End If


        ' If the path lookup or the database read fails, the steel name combo stays empty and the
        ' form still opens.
        Try
            SteelWorldDir = ProjectFolder & GetWords(Titels, 127)
            _databasePath = SteelWorldDir & GetWords(Titels, 128)

            Material_ReadNamesfromSteelWDatabase(_materialNames, _databasePath)
            For ia = 0 To _materialNames.GetUpperBound(0)
                MaterialComboBox.Items.Add(_materialNames(ia).ToString)
            Next
        Catch ex As Exception

        End Try
        ' Each category is copied into a private array so edits can be dropped on Cancel; the
        ' index array records where each copy came from in the project array.
        Dim ub = CountryLookup.Project3D.Concrete.GetUpperBound(0)
        ReDim _concreteMaterials(ub)
        ReDim _concreteIndices(ub)
        For ia = 0 To ub
            Copy_Material(CountryLookup.Project3D.Concrete(ia), _concreteMaterials(ia))
            _concreteIndices(ia) = ia
        Next

        ub = CountryLookup.Project3D.Steel.GetUpperBound(0)
        ReDim _steelMaterials(ub)
        ReDim _steelIndices(ub)
        For ia = 0 To ub
            Copy_Material(CountryLookup.Project3D.Steel(ia), _steelMaterials(ia))
            _steelIndices(ia) = ia
        Next

        ub = CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
        ReDim _rebarMaterials(ub)
        ReDim _rebarIndices(ub)
        For ia = 0 To ub
            Copy_Material(CountryLookup.Project3D.RebarSteel(ia), _rebarMaterials(ia))
            _rebarIndices(ia) = ia
        Next

        ' These two categories have their own Try blocks, so a failure in either leaves only that
        ' working array unset while the later steps still run.
        Try
            ub = CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0)
            ReDim _secondaryMaterials(ub)
            ReDim _resultIndexes(ub)
            For ia = 0 To ub
                Copy_Material(CountryLookup.Project3D.StructuralMaterials(ia), _secondaryMaterials(ia))
                _resultIndexes(ia) = ia
            Next
        Catch ex As Exception

        End Try

        Try
            ub = CountryLookup.Project3D.SupplementaryMaterials.GetUpperBound(0)
            ReDim _otherMaterials(ub)
            ReDim _otherIndices(ub)
            For ia = 0 To ub
                Copy_Material(CountryLookup.Project3D.SupplementaryMaterials(ia), _otherMaterials(ia))
                _otherIndices(ia) = ia
            Next
        Catch ex As Exception

        End Try
        ' Both GFRP column headers get extra text from the project's general info, closed by a
        ' parenthesis.
        GfrpDescriptionColumn.HeaderText &= GetWords(HeaderTitels, 647) & CountryLookup.GeneralInfo().Finish & ")"

        GfrpMaterialColumn.HeaderText &= GetWords(HeaderTitels, 647) & CountryLookup.GeneralInfo().Solvent & ")"


        GfrpMaterialLabel.Text = CountryLookup.GeneralInfo().Solvent

        MaterialLibrary.Laminate.CopyList(CountryLookup.Project3D.GFRP_Materials, _gfrpMaterials)
        Try
            For kk = 0 To _gfrpMaterials.Count - 1
                _gfrpIndices.Add(kk)
            Next


        Catch ex As Exception

        End Try

        ' The grids and lists are filled only after every working array exists, because they read
        ' from those arrays.
        Update_DGRS(_concreteMaterials, _steelMaterials, _rebarMaterials)
        Update_LST_Mat(ConcreteList, _concreteMaterials)
        Update_LST_Mat(SteelList, _steelMaterials)
        Update_LST_Mat(RebarList, _rebarMaterials)
        Update_LST_Mat(SecondaryList, _secondaryMaterials)
        Update_LST_Mat(OtherList, _otherMaterials)
        Update_LST_GFRP_Mat(GfrpList, _gfrpMaterials)
        UpdateMyUnits(CountryLookup.GeneralInfo)
        Try

            ' nPage1 picks the open tab and the list that receives nMat, while every other list
            ' starts on its first item; an out-of-range nMat throws and skips the selections that
            ' follow it.
            MainTabs.SelectedIndex = nPage1
            Select Case nPage1
                Case 0
                    ConcreteList.SelectedIndex = 0
                    SteelList.SelectedIndex = nMat
                    RebarList.SelectedIndex = 0
                    SecondaryList.SelectedIndex = 0
                    OtherList.SelectedIndex = 0
                    GfrpList.SelectedIndex = 0
                Case 1
                    ConcreteList.SelectedIndex = nMat
                    SteelList.SelectedIndex = 0
                    RebarList.SelectedIndex = 0
                    SecondaryList.SelectedIndex = 0
                    OtherList.SelectedIndex = 0
                    GfrpList.SelectedIndex = 0
                Case 2
                    ConcreteList.SelectedIndex = 0
                    SteelList.SelectedIndex = 0
                    RebarList.SelectedIndex = nMat
                    SecondaryList.SelectedIndex = 0
                    OtherList.SelectedIndex = 0
                    GfrpList.SelectedIndex = 0
                Case 3
                    ConcreteList.SelectedIndex = 0
                    SteelList.SelectedIndex = 0
                    RebarList.SelectedIndex = 0
                    SecondaryList.SelectedIndex = nMat
                    OtherList.SelectedIndex = 0
                    GfrpList.SelectedIndex = 0
                Case 4
                    ConcreteList.SelectedIndex = 0
                    SteelList.SelectedIndex = 0
                    RebarList.SelectedIndex = 0
                    SecondaryList.SelectedIndex = 0
                    OtherList.SelectedIndex = nMat
                    GfrpList.SelectedIndex = 0
                Case 5
                    ConcreteList.SelectedIndex = 0
                    SteelList.SelectedIndex = 0
                    RebarList.SelectedIndex = 0
                    SecondaryList.SelectedIndex = 0
                    OtherList.SelectedIndex = 0
                    GfrpList.SelectedIndex = nMat
            End Select
        Catch ex As Exception

        End Try

        ConcreteStandardBox.SelectedIndex = 0
        ConcreteUnits.SelectedIndex = 0
        ' Only the UseTableViewB path reaches this branch and hides Add and Apply.
        If _hideEditButtons = False Then
            AddButton.Visible = False
            ApplyButton.Visible = False
        End If

        Me.ShowDialog()

        ' The OK handler sets GetVals; when it is set, the working copies replace the project
        ' materials and the design sections are reset to match them.
        If GetVals = True Then
            GetMatVals()
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)

        End If

        ' The constructor runs the whole dialog, so the form is disposed before the caller gets
        ' the instance back.
        Try
            Me.Dispose()
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
