Partial Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Public DrawOriginX As Integer = NumericConstants.GetInt(290)
    Public DrawOriginY As Integer = NumericConstants.GetInt(290)
    Public BottomMargin As Integer = NumericConstants.GetInt(42)
    Public DetectionScaleX As Double = NumericConstants.GetDouble(97)
    Private _plateLoadScale As Double = NumericConstants.GetDouble(97)
    Public DetectionScale As Double = NumericConstants.GetDouble(97)
    Public ClickCount As Integer = NumericConstants.GetInt(1)
    Public HelicalEnabled As Boolean = NumericConstants.GetInt(1) <> 0
    Public ShowContextMenu As Boolean = NumericConstants.GetInt(1) <> 0
    Public HelicalPending As Boolean = NumericConstants.GetInt(1) <> 0
    Private _drawMode As Integer = NumericConstants.GetInt(1)
    Private _lastClickX As Integer = -1
    Private _lastClickY As Integer = -1
    Private _lastContextValue As Integer = -1
    Private _autoRefresh As Boolean = NumericConstants.GetInt(1) <> 0
    Private _stageChanged As Boolean = NumericConstants.GetInt(0) <> 0
    Private _temporarySurface As SlopeStability2.SlopeAnalysis = New SlopeStability2.SlopeAnalysis()
    Private _temporarySurfaces As List(Of SlopeStability2.SlopeAnalysis) = New List(Of SlopeStability2.SlopeAnalysis)()
    Private _needsRepaint As Boolean = NumericConstants.GetInt(1) <> 0
    Public ActionCode As Integer = -1
    Public RedrawPending As Boolean = NumericConstants.GetInt(1) <> 0
    Private _lineLoadBuffer As LineLoads.LineLoad = New LineLoads.LineLoad()
    Private _support As MOD_PileClass.Pile = New MOD_PileClass.Pile()
    Friend Structures As SurchargeCalculations.Surcharge = New SurchargeCalculations.Surcharge()
    Private _isDirty As Boolean = NumericConstants.GetInt(1) <> 0

    Friend WithEvents PrimaryStatusPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SecondaryStatusPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents InfoStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents TertiaryStatusPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents QuaternaryStatusPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents LayerMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents FirstMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SecondMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ThirdMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FourthMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents QuinaryStatusPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ItemMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents SurfaceMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents FifthMenuItem As System.Windows.Forms.MenuItem

    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        Elegant.Ui.RibbonLicenser.LicenseKey = StringResources.Decode("", 63130)
        Dim stageIndex As Integer
        FormLocalizer.AddUserControlToXml(Me, xDoc, node)
        GenActClickMenuItem.Tag = NumericConstants.GetInt(0)
        GenDeactMenuItem.Tag = NumericConstants.GetInt(3)
        GenEdit1MenuItem.Tag = NumericConstants.GetInt(2)
        ContextFirstLabel.Tag = NumericConstants.GetInt(15)
        ContextSecondLabel.Tag = NumericConstants.GetInt(16)
        GenBeforeActMenuItem.Tag = NumericConstants.GetInt(17)
        GenBeforeDeactMenuItem.Tag = NumericConstants.GetInt(18)
        GenAllActMenuItem.Tag = NumericConstants.GetInt(19)
        GenAllDeactMenuItem.Tag = NumericConstants.GetInt(20)
        ContextFirstLabel.Text = GenActClickMenuItem.Text
        ContextSecondLabel.Text = GenDeactMenuItem.Text
        GenBeforeActMenuItem.Text = GenActClickMenuItem.Text
        GenBeforeDeactMenuItem.Text = GenDeactMenuItem.Text
        GenAllActMenuItem.Text = GenActClickMenuItem.Text
        GenAllDeactMenuItem.Text = GenDeactMenuItem.Text
        PassLanguageToMenus()
        Try
            Dim lastStage As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages().Count - NumericConstants.GetInt(0)
            For stageIndex = NumericConstants.GetInt(1) To lastStage Step NumericConstants.GetInt(0)
                SectionTabs.TabPages(stageIndex).Text = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(stageIndex).Name
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New(nS1 As Integer)
        InitializeComponent()
        nSectionCur = nS1
        SetMissingNamesToToolstrip()
        InitFormLocale()
        HintToolTip.Active = NumericConstants.GetInt(0) <> 0
        GraphDrawing2.DefaultDataSeriesSettings(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SoilLayers, Color.Black)
        GraphDrawing2.DefaultDataSeriesSettings(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).BearingLayers, Color.Blue)
        _clickXs = New Double(NumericConstants.GetInt(15) - 1) {}
        _clickYs = New Double(NumericConstants.GetInt(15) - 1) {}
        _stageChanged = NumericConstants.GetInt(0) <> 0
        Try
            Update_TBstages(CountryLookup.Project3D.DesignSections(nSectionCur), SectionTabs)
        Catch ex As Exception
        End Try
        _stageChanged = NumericConstants.GetInt(1) <> 0
        CountryLookup.Project3D.DesignSections(nSectionCur).IsConstrained = NumericConstants.GetInt(0) <> 0
        Try
            CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage = CountryLookup.Project3D.DesignSections(nSectionCur).Stages().Count - NumericConstants.GetInt(0)
            SectionTabs.SelectedIndex = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        Catch ex As Exception
        End Try
        Try
            DirectCast(Me, System.Windows.Forms.UserControl).Text = CountryLookup.Project3D.DesignSections(nSectionCur).Name
        Catch ex As Exception
        End Try
        CommandInput.Top = StatusBar.Location.Y + NumericConstants.GetInt(2)
        CommandInput.Width = Me.Width - NumericConstants.GetInt(71)
        CommandInput.Top = StatusBar.Top + NumericConstants.GetInt(2)
        CountryLookup.Project3D.DesignSections(nSectionCur).IsPrecast = NumericConstants.GetInt(0) <> 0
        SummaryTableBuilder.PrimaryLabel = StringResources.Decode("", 59617)
        GenActClickMenuItem.Tag = NumericConstants.GetInt(0)
        GenDeactMenuItem.Tag = NumericConstants.GetInt(3)
        GenEdit1MenuItem.Tag = NumericConstants.GetInt(2)
        ContextFirstLabel.Tag = NumericConstants.GetInt(15)
        ContextSecondLabel.Tag = NumericConstants.GetInt(16)
        GenBeforeActMenuItem.Tag = NumericConstants.GetInt(17)
        GenBeforeDeactMenuItem.Tag = NumericConstants.GetInt(18)
        GenAllActMenuItem.Tag = NumericConstants.GetInt(19)
        GenAllDeactMenuItem.Tag = NumericConstants.GetInt(20)
        ContextFirstLabel.Text = GenActClickMenuItem.Text
        ContextSecondLabel.Text = GenDeactMenuItem.Text
        GenBeforeActMenuItem.Text = GenActClickMenuItem.Text
        GenBeforeDeactMenuItem.Text = GenDeactMenuItem.Text
        GenAllActMenuItem.Text = GenActClickMenuItem.Text
        GenAllDeactMenuItem.Text = GenDeactMenuItem.Text
        PassLanguageToMenus()
        Try
            DrawRoutines123()
            Me.Show()
        Catch ex As Exception
            MsgBox(ex.ToString(), CType(NumericConstants.GetInt(1), MsgBoxStyle), StringResources.Decode("", 60417))
        End Try
    End Sub

    Private Sub SetMissingNamesToToolstrip()
        FirstMenuItem.Name = StringResources.Decode("", 57674)
        SecondMenuItem.Name = StringResources.Decode("", 61422)
        ThirdMenuItem.Name = StringResources.Decode("", 58004)
        FourthMenuItem.Name = StringResources.Decode("", 61768)
        ActivateSupportItem.Name = StringResources.Decode("", 60743)
        DeactivateSupportItem.Name = StringResources.Decode("", 57964)
        EditSupportItem.Name = StringResources.Decode("", 61372)
        SupportSeparatorItem.Name = StringResources.Decode("", 57348)
        SupportResetItem.Name = StringResources.Decode("", 58100)
        SupportViewItem.Name = StringResources.Decode("", 62846)
        ActivateFromStageItem.Name = StringResources.Decode("", 60886)
        DeactivateFromStageItem.Name = StringResources.Decode("", 58609)
        ActivateBeforeStageItem.Name = StringResources.Decode("", 60716)
        DeactivateBeforeStageItem.Name = StringResources.Decode("", 57781)
        ActivateAllStagesItem.Name = StringResources.Decode("", 62493)
        DeactivateAllStagesItem.Name = StringResources.Decode("", 62933)
        StagesOptionsItem.Name = StringResources.Decode("", 62529)
        EditBoringItem.Name = StringResources.Decode("", 60673)
        BoringOptionsItem.Name = StringResources.Decode("", 57735)
        LineFirstSource.Name = StringResources.Decode("", 62805)
        LineSecondSource.Name = StringResources.Decode("", 59925)
        SurEditItem.Name = StringResources.Decode("", 62189)
        SurOptionsItem.Name = StringResources.Decode("", 61057)
        LineFirstTarget.Name = StringResources.Decode("", 61482)
        LineSecondTarget.Name = StringResources.Decode("", 63084)
        SurSeparatorItem.Name = StringResources.Decode("", 62204)
        LineThirdTarget.Name = StringResources.Decode("", 58834)
        LineFourthTarget.Name = StringResources.Decode("", 59563)
        LineFifthTarget.Name = StringResources.Decode("", 60664)
        LineSixthTarget.Name = StringResources.Decode("", 58948)
        LineActItem.Name = StringResources.Decode("", 62927)
        LineDeactItem.Name = StringResources.Decode("", 62443)
        LineEditItem.Name = StringResources.Decode("", 59882)
        LineOptionsItem.Name = StringResources.Decode("", 57578)
        LineFromActItem.Name = StringResources.Decode("", 63324)
        LineFromDeactItem.Name = StringResources.Decode("", 57536)
        LineSeparatorItem.Name = StringResources.Decode("", 63008)
        LineBeforeActItem.Name = StringResources.Decode("", 59729)
        LineBeforeDeactItem.Name = StringResources.Decode("", 63613)
        LineAllDeactItem.Name = StringResources.Decode("", 63379)
        LineExtraItem.Name = StringResources.Decode("", 60439)
        LineAllActItem.Name = StringResources.Decode("", 63650)
        SetLeftElMenuItem.Name = StringResources.Decode("", 62871)
        LeftElMenuItem.Name = StringResources.Decode("", 62089)
        ResetGlbLevelMenuItem.Name = StringResources.Decode("", 59481)
        FifthMenuItem2.Name = StringResources.Decode("", 58706)
        LeftBenchMenuItem.Name = StringResources.Decode("", 58562)
        RightBenchMenuItem.Name = StringResources.Decode("", 63486)
        LeftSlopeMenuItem.Name = StringResources.Decode("", 61294)
        RightSlopeMenuItem.Name = StringResources.Decode("", 61510)
        ContextMenuItem1.Name = StringResources.Decode("", 58496)
        ContextMenuItem2.Name = StringResources.Decode("", 57485)
        ContextMenuItem3.Name = StringResources.Decode("", 63627)
        ContextMenuItem4.Name = StringResources.Decode("", 62461)
        ContextMenuItem5.Name = StringResources.Decode("", 60102)
        ContextMenuItem6.Name = StringResources.Decode("", 58725)
        ContextMenuItem7.Name = StringResources.Decode("", 58604)
        ContextMenuItem8.Name = StringResources.Decode("", 59062)
        ContextMenuItem9.Name = StringResources.Decode("", 63659)
        ContextMenuItem10.Name = StringResources.Decode("", 61794)
        ContextMenuItem11.Name = StringResources.Decode("", 57962)
        ContextMenuItem12.Name = StringResources.Decode("", 63720)
        LayerMenuItemOne.Name = StringResources.Decode("", 59022)
        FifthMenuItem.Name = StringResources.Decode("", 57800)
        StageSubmenuItem.Name = StringResources.Decode("", 63381)
        ItemSeparatorMenuItem.Name = StringResources.Decode("", 58079)
        GenActClickMenuItem.Name = StringResources.Decode("", 61477)
        GenDeactMenuItem.Name = StringResources.Decode("", 60767)
        GenEdit1MenuItem.Name = StringResources.Decode("", 58837)
        GenSeparatorMenuItem.Name = StringResources.Decode("", 62283)
        GenSpacerMenuItem.Name = StringResources.Decode("", 62259)
        GenSpacerTwoMenuItem.Name = StringResources.Decode("", 61625)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
