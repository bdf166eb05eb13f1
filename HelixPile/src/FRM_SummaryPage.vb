Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at 1 and is not read anywhere in the constructors of this form.
    ''' </summary>
    Private _pageCount As Integer = 1
    ''' <summary>
    ''' Slots sit at fixed positions. The second constructor fills slots 0 to 3 and 15 to 17 but
    ''' adds only slot 1 (SummaryTab) to PagesTabs, so the other tabs are held but not shown.
    ''' </summary>
    Dim _tabPages(0 To 17) As TabPage

    ''' <summary>
    ''' Builds the form and hands it, with xDoc and node, to AddControlFormToXml. Unlike the other
    ''' constructor, this one does not call ShowDialog itself.
    ''' </summary>
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    Sub New(ByVal nSectionCur1 As Integer, ByVal ShowCurrentDS As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        Me._designSectionIndex = nSectionCur1
        ' Clamps the index to at least 1, so 0 or a negative value selects section 1. The selector
        ' list below is also built from index 1 upward.
        Me._designSectionIndex = Math.Max(Me._designSectionIndex, 1)
        PassInitialSummaryResults(Me._designSectionIndex, False)
        ' The footer appears only for two or more warnings; a single warning leaves it hidden.
        If AnalysisWarningCount > 1 Then FooterPanel.Visible = True

        Dim idx As Integer
        ' Any failure while listing sections is swallowed, leaving whatever items were already
        ' added. Entries read like "3 - Name", using the array index.
        Try
            For idx = 1 To CountryLookup.DesignSections.GetUpperBound(0)
                SectionSelector.Items.Add(idx & _
                                " - " & _
                                CountryLookup.DesignSections(idx).Name)
            Next
        Catch ex As Exception

        End Try

        ' This call is not inside a Try, so _designSectionIndex must not exceed the upper bound of
        ' DesignSections or the constructor fails here.
        UpdateCBXforFootingsAndPiles(CountryLookup.DesignSections(Me._designSectionIndex))

        _tabPages(1) = SummaryTab
        _tabPages(0) = CurrentTab
        _tabPages(3) = DetailTab
        _tabPages(2) = PageTab
        _tabPages(15) = CapsTab
        _tabPages(16) = PlatesTab
        _tabPages(17) = FootingsTab

        PagesTabs.TabPages.Add(_tabPages(1))

        CurrentToggle.TextImageRelation = TextImageRelation.ImageBeforeText 'ImageBeforeText
        ToggleFour.TextImageRelation = TextImageRelation.ImageBeforeText 'ImageBeforeText

        CurrentToggle.TextAlign = ContentAlignment.MiddleCenter
        ToggleFour.TextAlign = ContentAlignment.MiddleCenter

        Try
            SectionSelector.SelectedIndex = Me._designSectionIndex
        Catch ex As Exception

        End Try

        Try
            CapsSelector.SelectedIndex = 1
        Catch ex As Exception

        End Try

        Try
            WallSelector.SelectedIndex = 1
        Catch ex As Exception

        End Try

        CurrentToggle.RadioGroupName = "Radio Group 1"
        ToggleFour.RadioGroupName = "Radio Group 2"
        ' Both toggle groups start pressed, then ShowCurrentDS releases one pair. False releases
        ' CurrentToggle and SummaryToggle; True releases ToggleFour and SecondSummaryToggle.
        ToggleFour.Pressed = True
        CurrentToggle.Pressed = True
        CurrentToggle.Enabled = True
        StagesToggle.Pressed = True

        If ShowCurrentDS = False Then
            CurrentToggle.Pressed = False
            SummaryToggle.Pressed = False
        Else
            ToggleFour.Pressed = False
            SecondSummaryToggle.Pressed = False
        End If

        Me.Focus()
        Me.ShowInTaskbar = False

        ' The dialog is modal, so the constructor blocks here until the user closes the form and
        ' then disposes it. The caller therefore gets back an instance that is already disposed.
        Me.ShowDialog()

        Try
            MyBase.Dispose()
        Catch ex As Exception

        End Try

    End Sub



End Class
