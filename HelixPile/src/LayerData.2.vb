Imports System.Xml
Partial Public Class LayerData
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Backing table for LayerGrid; InitializeLayerForm adds its four columns and AddLDATArow fills
    ''' rows by position, so the column order must stay elevation, soil name, OCR, Ko.
    ''' </summary>
    Dim _layerTable As New DataTable(TextDecoder.Decode("", 63509))

    ''' <summary>
    ''' Working list of borings filled from the project by CopyTo; the validated handlers write user
    ''' edits here, always at the list-box index plus one.
    ''' </summary>
    Private _boringList As New List(Of BoringHelpers.Boring)
    ''' <summary>
    ''' Starts from SurfaceLineModule.LayerCounter; the add and clone handlers reset it to the index
    ''' of the last boring in _boringList.
    ''' </summary>
    Private _boringCount As Integer = SurfaceLineModule.LayerCounter
    ''' <summary>
    ''' Index of the boring shown in the second grid, set by the list-box selection and by the add
    ''' and clone handlers.
    ''' </summary>
    Private _baseIndex As Integer = BinaryResources.GetInt(0)

    ''' <summary>
    ''' Builds the form only to export its control texts into the localisation XML: form controls
    ''' first, then each top-level context-menu item, recursing under the element that call returns.
    ''' No dialog is shown.
    ''' </summary>
    Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is needed by the designer.
        InitializeComponent()
        InitFormLocale()
        Dim sNode As XmlElement = FormLocalizer.AddControlFormToXml(Me, xDoc, node)
        For Each Obj As ToolStripMenuItem In LayerContextMenu.Items
            FormLocalizer.RecurseToolMenuItemItemXml(Obj, xDoc, sNode)
        Next
    End Sub
    Private _allowEdit As Boolean = BinaryResources.GetInt(1)
    Private _boringNames As New List(Of String)


    ''' <summary>
    ''' Loads the controls from CountryLookup.Project3D and shows the form modally. After OK or
    ''' Cancel hides it, the code writes results back through GetForm and SetBoringCounters only
    ''' when GetVals is set, which only the OK handler does.
    ''' </summary>
    Sub New(ByVal nBindex1 As Integer, ByVal nSection As Integer, ByVal ChangeSectionBoring As Boolean, Optional ByVal AllowSelection As Boolean = True)


        Try
            InitializeComponent()
            InitFormLocale()
            _boringIndex = nBindex1
            _designSectionIndex = nSection
            ' The boring and layer editing controls are switched on only when a data file was
            ' found.
            If UnitConversions.DataFileFound Then
                LayerComboBox.Enabled = BinaryResources.GetInt(1)
                AddBoringButton.Enabled = BinaryResources.GetInt(1)
                DeleteBoringButton.Enabled = BinaryResources.GetInt(1)

            End If

            EditButton.Enabled = BinaryResources.GetInt(1)

            ' Works on a copy of the section's Su tag list; GetForm writes this list back to the
            ' parent section.
            _boringNames.AddRange(CountryLookup.Project3D.DesignSections(_designSectionIndex).SuProfileTags)
            Try
                UpdateSuTagLabel(_boringNames)
            Catch ex As Exception

            End Try


            UpdateMyUnits(CountryLookup.Project3D.DesignSections(BinaryResources.GetInt(1)).ProjectInfo)
            UpdateSPTrecs(CountryLookup.Project3D.SptRecords, SptCombo)
            UpdateCPTrecs(CountryLookup.Project3D.CptRecords, CptCombo)
            ' Stored index plus an offset; GetForm stores SelectedIndex - 1, so the two offsets
            ' must agree for a value to survive a round trip. An out-of-range value throws and is
            ' ignored, leaving the default selection.
            Try
                SptCombo.SelectedIndex = CountryLookup.Project3D.DesignSections(_designSectionIndex).SPTindex + BinaryResources.GetInt(0)
            Catch ex As Exception

            End Try

            Try
                CptCombo.SelectedIndex = CountryLookup.Project3D.DesignSections(_designSectionIndex).CPTindex + BinaryResources.GetInt(0)
            Catch ex As Exception

            End Try


            Dim NUmBoring As Integer = CountryLookup.Project3D.Borings.Count - BinaryResources.GetInt(0)

            CountryLookup.Project3D.Borings(BinaryResources.GetInt(1)).CopyTo(CountryLookup.Project3D.Borings, _boringList)
            Try
                For i = BinaryResources.GetInt(0) To CountryLookup.Project3D.Sleeves.Count - BinaryResources.GetInt(0)
                    ProfileColumn.Items.Add(CountryLookup.Project3D.Sleeves(i).Name)
                Next
            Catch ex As Exception

            End Try

            ' Unlike the neighbouring blocks, a bad starting selection is reported to the user
            ' rather than silently ignored.
            UpdateBoringList(CountryLookup.Project3D.Borings)
            Try
                BoringListBox.SelectedIndex = _boringIndex - BinaryResources.GetInt(0)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            MainGroup.Enabled = AllowSelection
            ' Blocks until OK or Cancel hides the form; the form object stays alive, so its
            ' controls can still be read below.
            ShowDialog()

        Catch ex As Exception
            ' Setup failures are reported, but execution still reaches the GetVals check.
            MsgBox(ex.ToString, , UnitConversions.AppTitle + TextDecoder.Decode("", 59559))
        End Try

        If GetVals Then
            ' AllowSelection becomes GetForm's Reload flag, so design-section bookkeeping only
            ' runs when boring selection was allowed.
            GetForm(AllowSelection)
            CountryLookup.Project3D.SetBoringCounters()
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me._components Is Nothing) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub



End Class
