' Shows a modal dialog that fills one list, or two, from string arrays and records which entry the
' user picked. Each list constructor fills the controls, selects the first entry and calls
' ShowDialog itself, so the choice is already in MyVAL (and MyVAL2) when construction returns. The
' OK handler sets GetValsB before hiding the form, while Cancel only hides it and leaves the
' indexes at -1. Two constructors also pass a design-section ID to
' MOD_DesignSection.ExamineAllLinks after OK, and one neither fills nor shows the lists but hands
' the localized form to AddControlFormToXml.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml

Public Class FRM_OptimizeSlabsSelect
    ''' <summary>
    ''' Stays False unless OK was clicked; every list constructor checks it after ShowDialog
    ''' returns.
    ''' </summary>
    Public GetValsB As Boolean = False
    ''' <summary>
    ''' -1 means no selection was accepted; MyVAL2 is written only by the two-list constructor.
    ''' </summary>
    Public MyVAL As Integer = -1
    Public MyVAL2 As Integer = -1

    ''' <summary>
    ''' Localizes the form first, then passes it with xDoc and node to AddControlFormToXml.
    ''' </summary>
    Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    Sub New(ByRef MyL() As Integer, ByRef MyA() As Double, ByRef tempS() As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' The ID is resolved from the selected load case before the dialog opens, while the design
        ' sections are read again after OK so ExamineAllLinks gets the fresh array.
        Dim ID As Integer = UnitConversions.SelectedLoadCase
        Dim ds() As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections()
        ID = GetMyDSparent(ds, ID)
        For I As Integer = 0 To tempS.GetUpperBound(0)
            FirstList.Items.Add(tempS(I))
        Next
        ' tempS needs at least one entry, since setting index 0 on an empty list throws.
        FirstList.SelectedIndex = 0
        ' Blocks until OK or Cancel hides the form.
        ShowDialog()
        If GetValsB = True Then
            MyVAL = FirstList.SelectedIndex()
            ds = CountryLookup.DesignSections()
            MOD_DesignSection.ExamineAllLinks(ID, ds)
        End If

    End Sub
    Sub New(ByRef tempS() As String, ByRef MyDescribe As String, ByRef MyListText As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim ID As Integer = UnitConversions.SelectedLoadCase
        Dim ds() As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections()
        ID = GetMyDSparent(ds, ID)
        For I As Integer = 0 To tempS.GetUpperBound(0)
            FirstList.Items.Add(tempS(I))
        Next
        Me.Text = MyDescribe
        FirstGroup.Text = MyListText
        FirstList.SelectedIndex = 0

        ShowDialog()
        If GetValsB = True Then
            MyVAL = FirstList.SelectedIndex()
            ds = CountryLookup.DesignSections()
            MOD_DesignSection.ExamineAllLinks(ID, ds)
        End If

    End Sub
    Sub New(ByRef MyL() As Integer, ByRef MyA() As Double, ByRef tempS() As String, ByRef MyIndex As Integer, ByRef MyDescribe As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        For I As Integer = 0 To tempS.GetUpperBound(0)
            FirstList.Items.Add(tempS(I))
        Next
        Me.Text = MyDescribe
        FirstList.SelectedIndex = 0

        ShowDialog()
        If GetValsB = True Then
            MyVAL = FirstList.SelectedIndex()
        End If

    End Sub
    Sub New(ByRef tempS() As String, ByRef MyDescribe As String, ByRef MyListText As String, ByRef MyIndex As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        For I As Integer = 0 To tempS.GetUpperBound(0)
            FirstList.Items.Add(tempS(I))
        Next
        Me.Text = MyDescribe
        FirstGroup.Text = MyListText
        FirstList.SelectedIndex = 0

        ShowDialog()
        If GetValsB = True Then
            MyVAL = FirstList.SelectedIndex()
        End If

    End Sub
    Sub New(ByRef tempS() As String, ByRef MyDescribe As String, ByRef MyListText As String, ByRef MyIndex As Integer, ByRef tempS2() As String, ByRef MyListText2 As String, ByRef MyIndex2 As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        For I As Integer = 0 To tempS.GetUpperBound(0)
            FirstList.Items.Add(tempS(I))
        Next
        Me.Text = MyDescribe
        FirstGroup.Text = MyListText
        FirstList.SelectedIndex = 0
        ' Only this constructor makes the second group visible and fills it.
        SecondGroup.Visible = True
        For I As Integer = 0 To tempS2.GetUpperBound(0)
            SecondList.Items.Add(tempS2(I))
        Next
        SecondGroup.Text = MyListText2
        SecondList.SelectedIndex = 0

        ShowDialog()
        If GetValsB = True Then
            MyVAL = FirstList.SelectedIndex()
            MyVAL2 = SecondList.SelectedIndex()
        End If

    End Sub


    ''' <summary>
    ''' Appends one line per section without clearing existing items; forces(I) pairs with
    ''' sections(I), so forces must be at least as long as sections. Sections are typed Object, so
    ''' D1 and D2 are resolved late, at run time.
    ''' </summary>
    Private Sub UpdateLST(ByRef sections() As Object, ByRef forces() As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef extended As Boolean)
        Dim TEMP As String
        For I As Integer = 0 To sections.GetUpperBound(0)
            TEMP = ""
            TEMP = "N=" & Math.Round(forces(I), units.Precision) & " " & units.Texture
            TEMP = TEMP & " " & Slab_ReturnReinforcementString(sections(I), " ", extended)
            ' Ad1 and Ad2 raise D1 and D2 to the power returned by NumericConstants.GetInt(2),
            ' each labelled with units.Finish.
            TEMP = TEMP & " Ad1=" & Math.Pow(sections(I).D1, NumericConstants.GetInt(2)) & " " & units.Finish & ", Ad2=" & Math.Pow(sections(I).D2, NumericConstants.GetInt(2)) & " " & units.Finish
            FirstList.Items.Add(TEMP)
        Next
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Leaves GetValsB False, so the caller's indexes stay -1; hiding the form ends the
        ' ShowDialog call in the constructor.
        Me.Hide()
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Must be set before Hide, because hiding returns control to the constructor, which reads
        ' this flag at once.
        GetValsB = True
        Me.Hide()
    End Sub


    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

End Class
