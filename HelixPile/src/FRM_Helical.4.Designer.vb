Imports System.Xml

Partial Class FRM_Helical
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TopPipeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TopPipeLabel As System.Windows.Forms.Label
    Friend WithEvents TopPipeUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DpPipeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DpPipeLabel As System.Windows.Forms.Label
    Friend WithEvents DpPipeUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DpPipeNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ApPipeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ApPipeLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalPipeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ExternalPipeLabel As System.Windows.Forms.Label
    Friend WithEvents JPipeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents JPipeLabel As System.Windows.Forms.Label
    Friend WithEvents SectionList As System.Windows.Forms.ListBox
    Friend WithEvents IdealButton As Elegant.Ui.Button
    Friend WithEvents PileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PileTypeLabel As System.Windows.Forms.Label
    Friend WithEvents SelectConfigButton As Elegant.Ui.Button
    Friend WithEvents ApplyButton As Elegant.Ui.Button
    Friend WithEvents SaveConfigButton As Elegant.Ui.Button
    Friend WithEvents AddConfigButton As Elegant.Ui.Button
    Friend WithEvents TiebackLabel As System.Windows.Forms.Label
    Friend WithEvents PlateShapeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TopDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MidDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LowDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TopPanColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BottomDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BottomPanColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WidthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EditRcButton As Elegant.Ui.Button
    Friend WithEvents UseRcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConfigTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ConfigPanel As System.Windows.Forms.Panel
    Friend WithEvents PileFinComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UseFinsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FinStartTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinStartLabel As System.Windows.Forms.Label
    Friend WithEvents FinSizeLabel As System.Windows.Forms.Label
    Friend WithEvents FinSpacingLabel As System.Windows.Forms.Label
    Friend WithEvents EditFinsButton As Elegant.Ui.Button
    Friend WithEvents ThetaPanel As System.Windows.Forms.Panel
    Friend WithEvents FinThetaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinThetaLabel As System.Windows.Forms.Label
    Friend WithEvents McCleanLabel As System.Windows.Forms.Label
    Friend WithEvents McCleanPanel As System.Windows.Forms.Panel
    Friend WithEvents McCleanButton As Elegant.Ui.Button

    Public GetValues As Boolean = BinaryResources.GetInt(1) <> 0
    Private _currentAnchorIndex As Integer
    Private _sections As MOD_Helical.Helical_Anchor()
    Private _sectionIndex As Integer
    Private _pointIndex As Integer

    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(iHelix As Integer, nSectionCur1 As Integer)
        InitializeComponent()
        InitFormLocale()
        Dim i As Integer
        Dim upper As Integer = CountryLookup.HelicalAnchors().GetUpperBound(BinaryResources.GetInt(1))
        _sectionIndex = nSectionCur1
        _sectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections(), _sectionIndex)
        ReDim _sections(upper + BinaryResources.GetInt(0) - 1)
        Try
            For i = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
                _sections(i) = New MOD_Helical.Helical_Anchor()
                _sections(i).Copy(CountryLookup.HelicalAnchors(i), _sections(i))
            Next
        Catch ex As Exception
        End Try
        UpdateMyUnits(CountryLookup.GeneralInfo())
        UpdateCBXfins(PileFinComboBox, CountryLookup.Project3D.PileFinConfigs)
        iHelix = Math.Max(BinaryResources.GetInt(1), iHelix)
        HostPanel.Dock = CType(BinaryResources.GetInt(16), DockStyle)
        Try
            For i = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
                SectionList.Items.Add(CountryLookup.HelicalAnchors(i).Name)
            Next
        Catch ex As Exception
        End Try
        SectionList.SelectedIndex = iHelix
        UpdateHelicalForm(_sections(_currentAnchorIndex), _pointIndex)
        TopDepthColumn.HeaderText = TopDepthColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 59718)
        MidDepthColumn.HeaderText = MidDepthColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 59718)
        LowDepthColumn.HeaderText = LowDepthColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 59718)
        TopPanColumn.HeaderText = TopPanColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 59718)
        BottomDepthColumn.HeaderText = BottomDepthColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 59718)
        BottomPanColumn.HeaderText = BottomPanColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 60454)
        WidthColumn.HeaderText = WidthColumn.HeaderText & TextDecoder.Decode("", 62994) & CountryLookup.GeneralInfo().WidthUnit & TextDecoder.Decode("", 59718)
        ShowDialog()
        If GetValues Then
            GetTiebackValues()
            CodeTables.CheckAllHelicalPileIndexes(CountryLookup.DesignSections())
        End If
        MyBase.Dispose()
    End Sub
End Class
