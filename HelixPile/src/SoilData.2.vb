Imports System.ComponentModel
Imports System.Xml

Imports System.Math

Partial Public Class SoilData
    Inherits Form

#Region "Variables"

    Private _layerCount As Integer = -1
    Private _columnCount As Integer = -1

    ' We need to make a copy of the pile classes - if the user hits cancel this allows us to revert back to the previous state
    Private _layers As New List(Of EarthPressure.SoilLayer2)

    Dim _copiedIndex As Integer = -1
    ''' <summary>
    ''' Receives the sleeve number (1, 2, 3, ...) of each layer copied into _layers, in the same
    ''' order, so the same position in both lists refers to the same sleeve.
    ''' </summary>
    Private _indexList As New List(Of Integer)

#End Region

    ''' <summary>
    ''' This constructor touches no layer data; after InitializeComponent it passes the form to
    ''' AddControlFormToXml, then hands every top-level item of each menu below to
    ''' RecurseToolMenuItemItemXml, always with xDoc and the returned ele1 as arguments.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        UserHasClickedOK = True

        InitializeComponent()

        InitFormLocale()

        ' ele1 is the parent for every menu walk that follows, so it must be obtained before any
        ' RecurseToolMenuItemItemXml call.
        Dim ele1 = AddControlFormToXml(Me, xDoc, node)

        'need to add in the menu strip items
        For Each Tool As ToolStripMenuItem In AtmMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)
        Next

        For Each Tool As ToolStripMenuItem In ExtraContextMenu1.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)
        Next

        For Each Tool As ToolStripMenuItem In EstimateMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In DrContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In SecondarySoilMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In PrimarySoilMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In CurrencyMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In LoadMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In SoilContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In KoNcMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In PrimaryContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In ClaySoftContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In KaCvMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next


        For Each Tool As ToolStripMenuItem In KpMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In ExtraContextMenu2.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In ExtraContextMenu3.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In CntmContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        ' FrCvClay1MenuItem is a single item rather than a menu, so it is passed directly instead
        ' of through a loop over Items.
        RecurseToolMenuItemItemXml(FrCvClay1MenuItem, xDoc, ele1)


        For Each Tool As ToolStripMenuItem In FrcvContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In FrPeakClayContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In FrPeakContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In SecondaryContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next


        For Each Tool As ToolStripMenuItem In ExtraContextMenu4.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next

        For Each Tool As ToolStripMenuItem In ExtraContextMenu5.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next
        For Each Tool As ToolStripMenuItem In ExtraContextMenu6.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next


        For Each Tool As ToolStripMenuItem In SuEstContextMenu.Items
            RecurseToolMenuItemItemXml(Tool, xDoc, ele1)

        Next


    End Sub

    ''' <summary>
    ''' Editing constructor. nSectionCur1 selects the design section whose unit system is applied.
    ''' nSindex is the layer shown first and counts from 1, because the list selection is later set
    ''' to nSindex - 1.
    ''' </summary>
    Public Sub New(ByVal nSectionCur1 As Integer, ByVal nSindex As Integer, ByVal DoNotAllowEditingB As Boolean)

        UserHasClickedOK = True


        InitializeComponent()

        InitFormLocale()

        _currentRow = nSectionCur1

        ' Without AnalysisCheckEnabled both groups are hidden and disabled, but they are made
        ' visible again further down once the layer copy succeeds.
        If UnitConversions.AnalysisCheckEnabled = True Then
            DescribeGroup.Visible = True
            NailsGroup.Visible = True
        Else
            DescribeGroup.Visible = False
            DescribeGroup.Enabled = False
            NailsGroup.Visible = False
            NailsGroup.Enabled = False
        End If
        ' The renames must run before RemoveAt(2): once item 2 is removed, the old item 3 moves to
        ' index 2 and index 3 may no longer exist. Item 2 is removed in every case.
        If UnitConversions.StageCount = 0 Then


            ModelCombo.Items.Item(1) = "Permanent"
            ModelCombo.Items.Item(0) = "Temporary"
            ModelCombo.Items.Item(3) = "Remedial"
        End If
        ModelCombo.Items.RemoveAt(2)


        ShowTestDataToggle.Pressed = UnitConversions.ShowSpringSymbols

        ' Combo index k holds the description of soil code k + 1, because the codes run from 1 to
        ' 305.
        For i As Integer = 1 To 305
            SoilClassComboBox.Items.Add(SoilTypeModule.SoilTypeCodes.ReturnDescription(i))
        Next


        Try


            ' With DataFileFound, a warning is shown and every section is enabled. Otherwise a
            ' smaller set plus the peak and constant-volume angle boxes is enabled, and only when
            ' ShowFootnotes is False.
            If UnitConversions.DataFileFound Then

                MsgBox("Soil data cannot be edited in a demonstration version. Extra toolbars are available in the full version of Helix. References must be included in soil descriptions (option in project properties)", MsgBoxStyle.Exclamation, "Editing of soil data")

                EstimateSection.Enabled = True
                ParameterSection1.Enabled = True
                ParameterSection3.Enabled = True
                EditSection.Enabled = True
                ParameterSection5.Enabled = True
                ParameterSection6.Enabled = True
                ParameterSection7.Enabled = True
                ParameterSection2.Enabled = True
                AtmSection.Enabled = True
                EurSection.Enabled = True
                KpGroup.Enabled = True

                ParameterSection4.Enabled = True

                MainTabControl.Enabled = True
            ElseIf UnitConversions.ShowFootnotes = False Then
                AtmSection.Enabled = True
                ParameterSection3.Enabled = True
                EurSection.Enabled = True

                KpGroup.Enabled = True

                ParameterSection4.Enabled = True

                FRpeakText.Enabled = True
                AngleTextBox.Enabled = True
            End If

            ' Failures while reading the options or applying the unit system of
            ' DesignSections(_currentRow) are swallowed, so the layers are still copied.
            Try
                AutoCheckBox.Checked = UnitConversions.ShowOutputPane
                ButteeCheckBox.Checked = UnitConversions.ShowSearchBar



                UpdateSoilUnits(CountryLookup.DesignSections(_currentRow).ProjectInfo.UnitSystem)
            Catch ex As Exception

            End Try

            UpdateClassificationOptions()
            ' Sleeve 0 is not edited. With Sleeves.Count = 4 the count is 3, sleeves 1 to 3 are
            ' cloned and _indexList becomes {1, 2, 3}. EarthPressure.LayerCount receives the same
            ' value.
            _layerCount2 = CountryLookup.Project3D.Sleeves.Count - 1
            Global.HelixPile.EarthPressure.LayerCount = CountryLookup.Project3D.Sleeves.Count - 1

            For i = 1 To _layerCount2

                ' An empty slot in the shared list gets a new layer before cloning, so each copy
                ' is taken from an actual layer object.
                If CountryLookup.Project3D.Sleeves(i) Is Nothing Then
                    CountryLookup.Project3D.Sleeves(i) = New EarthPressure.SoilLayer2(True)
                End If
                _indexList.Add(i)
                _layers.Add(CountryLookup.Project3D.Sleeves(i).Clone(True, True)) 'make a copy en-masse'
            Next


            ' A negative nSindex is treated as 0, which sets the list selection to -1, meaning no
            ' layer is selected. nSindex 3 selects the third list entry.
            nSindex = Math.Max(nSindex, 0)
            UpdateSoilsForm(nSindex)

            MainTabs.TabPages.Remove(TabPageTwo)
            MainTabs.TabPages.Remove(TabPageFour)
            LayerListBox.SelectedIndex = nSindex - 1


            If DoNotAllowEditingB = True Then
                EditSection.Enabled = True
            End If
            DescribeGroup.Visible = True
            NailsGroup.Visible = True


            ' The form ends 16 pixels past the description panel. For example, a panel at X 400
            ' with width 300 gives a form width of 716 and a left panel width of 690.
            Me.Width = DescriptionPanel.Location.X + DescriptionPanel.Width + 16
            LeftPanel.Width = Me.Width - 26


        Catch ex As Exception
            ' Any failure during setup is shown as the full exception text, and the form is still
            ' created.
            MsgBox(ex.ToString)
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning the call came
        ' through Dispose rather than the finalizer. The base class is called last in both cases.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()

        End If

        MyBase.Dispose(disposing)



    End Sub

End Class
