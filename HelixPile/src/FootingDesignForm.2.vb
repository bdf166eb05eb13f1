' Runs a modal dialog for editing one footing of a design section. Each editing constructor sets
' the section index, fills the material combos, copies the footing into the private `_footing`,
' loads the controls and blocks in ShowDialog. When the dialog closes with GetVals set, it may
' confirm resetting calculated results, writes the control values back to the footing,
' recalculates loads and re-examines links across all design sections. The index-based path and
' Dispose can also remove entries from the section's Footings list, driven by HasChanges and
' ActiveRow.
Option Explicit On
Imports System.ComponentModel
Imports System.Math

Partial Friend Class FootingDesignForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read after the dialog closes and again in Dispose; together with ActiveRow it decides
    ''' whether footing entries are removed from the section list.
    ''' </summary>
    Public HasChanges As Boolean = BinaryResources.GetInt(1) <> 0
    ''' <summary>
    ''' Working copy filled by Copy; the slab strip setup reads this copy, while GetMyForm writes
    ''' into the live footing instead.
    ''' </summary>
    Private _footing As FootingModule.Footing = New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
    ''' <summary>
    ''' Checked once ShowDialog returns: when true the form's values are committed to the footing;
    ''' Dispose also tests it before removing entries.
    ''' </summary>
    Private GetVals As Boolean = BinaryResources.GetInt(1) <> 0
    Public HasChanges2 As Boolean = False

    ''' <summary>
    ''' Does not show the dialog; it only builds and localises the controls, then passes the form to
    ''' FormLocalizer to be written under parentElement in the given XML document.
    ''' </summary>
    Public Sub New(ByRef doc As System.Xml.XmlDocument, ByRef parentElement As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, doc, parentElement)
    End Sub

    ''' <summary>
    ''' The whole edit session runs inside this constructor: by the time New returns, the dialog has
    ''' closed, the results have been committed or discarded, and the form has been disposed.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, ByVal footingIndex As Integer, ByVal unitSystem As Integer, ByVal formIndex As Integer, ByVal optionFlag As Boolean, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByVal reserved3 As Integer, ByVal designIndex As Integer)
        InitializeComponent()
        InitFormLocale()
        ' Must be set first, because every later CountryLookup.DesignSections lookup is indexed by
        ' it.
        Me.SectionIndex = designIndex
        HiddenCheck.Visible = BinaryResources.GetInt(0) <> 0
        nStages = CountryLookup.DesignSections(Me.SectionIndex).Nstages
        Me._formIndex = formIndex
        If mode = 0 Then
            Me.HasChanges = BinaryResources.GetInt(0) <> 0
            ' Only mode 0 records HasChanges and the row; cleanup later tests ActiveRow for 0 to
            ' choose between clearing the whole list and removing a single entry.
            Me.ActiveRow = footingIndex
        End If
        UpdateMyUnits(unitSystem)
        MaterialRoutines.UpdateMaterialList(ConcreteCombo, CountryLookup.Project3D.Concrete)
        MaterialRoutines.UpdateMaterialList(BarSizeComboBox, CountryLookup.Project3D.RebarSteel)
        MaterialRoutines.UpdateMaterialList(GradeComboBox, CountryLookup.Project3D.Steel)
        Me.PileSpacingX = CountryLookup.DesignSections(Me.SectionIndex).ProjectInfo.Left
        Me.PileSpacingY = CountryLookup.DesignSections(Me.SectionIndex).ProjectInfo.Right
        ' The live footing is copied, so the slab strip data is set up on `_footing` rather than
        ' on the list entry.
        CountryLookup.DesignSections(Me.SectionIndex).Footings(footingIndex).Copy(Me._footing, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
        DetailPanel.Visible = BinaryResources.GetInt(1) <> 0
        ' The main controls are filled from the live list entry, not from the copy.
        UpdateMyForm(CountryLookup.DesignSections(Me.SectionIndex).Footings(footingIndex), formIndex)
        ' Items are added in reverse order, from toggle 6 down to toggle 1, which sets their order
        ' in the menu.
        PopupMenu.Items.Add(ShapeRectToggle6)
        PopupMenu.Items.Add(ShapeRectToggle5)
        PopupMenu.Items.Add(ShapeRectToggle4)
        PopupMenu.Items.Add(ShapeRectToggle3)
        PopupMenu.Items.Add(ShapeRectToggle2)
        PopupMenu.Items.Add(ShapeRectToggle1)
        UpdateSlabReinfGeneral()
        UpdateSlabStripFormData(Me._footing)
        UpdateDVG_SlabStrips(SlabStripGrid, Me._footing)
        ' Blocks until the user closes the dialog; everything after this handles the result.
        ShowDialog()
        Try
            If GetVals Then
                ' If results were already calculated, the user must confirm. Any other answer
                ' returns at once, which leaves the footing unchanged and also skips the
                ' Hide/Dispose block below.
                If UnitConversions.IsCalculated Then
                    Dim msg As String = TextDecoder.Decode("", 57743) & TextDecoder.Decode("", 60625)
                    Beep()
                    If MsgBox(msg, CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 60249)) <> BinaryResources.GetInt(17) Then
                        Return
                    End If
                    ' The flag is cleared and the section's calculated results are reset before
                    ' any new values are written.
                    UnitConversions.IsCalculated = BinaryResources.GetInt(1) <> 0
                    SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections(Me.SectionIndex), BinaryResources.GetInt(1) <> 0)
                End If
                GetMyForm(CountryLookup.DesignSections(Me.SectionIndex).Footings(footingIndex), formIndex)
                ' Loads for the whole section are recalculated only when the footing's LoadType
                ' matches the looked-up value.
                If CountryLookup.DesignSections(Me.SectionIndex).Footings(footingIndex).LoadType = BinaryResources.GetInt(0) Then
                    CountryLookup.DesignSections(Me.SectionIndex).Footings(footingIndex).CalculateAllLoads(CountryLookup.DesignSections(Me.SectionIndex))
                End If
                SummaryTableBuilder.ExamineAllLinks(Me.SectionIndex, CountryLookup.DesignSections())
            ElseIf Me.HasChanges And (If(optionFlag, 1, 0) = BinaryResources.GetInt(1)) Then
                If Me.ActiveRow = 0 Then
                    CountryLookup.DesignSections(Me.SectionIndex).Footings.Clear()
                Else
                    CountryLookup.DesignSections(Me.SectionIndex).Footings.RemoveAt(CountryLookup.DesignSections(Me.SectionIndex).Footings.Count - BinaryResources.GetInt(0))
                End If
            End If
        Catch ex As Exception
            ' Any failure while committing is shown to the user as the full exception text and is
            ' not rethrown.
            MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 58083))
        End Try
        ' Errors from hiding or disposing are swallowed so that the constructor still returns.
        Try
            Me.Hide()
            MyBase.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow for a footing passed by reference. It has no popup, grid or HiddenCheck setup, and
    ''' it has no removal path when the dialog is dismissed.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, ByRef footing As FootingModule.Footing, ByVal unitSystem As Integer, ByVal formIndex As Integer, ByVal optionFlag As Boolean, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByVal reserved3 As Integer, ByVal designIndex As Integer)
        InitializeComponent()
        InitFormLocale()
        Me.SectionIndex = designIndex
        nStages = CountryLookup.DesignSections(Me.SectionIndex).Nstages
        Me._formIndex = formIndex
        UpdateMyUnits(unitSystem)
        MaterialRoutines.UpdateMaterialList(ConcreteCombo, CountryLookup.Project3D.Concrete)
        MaterialRoutines.UpdateMaterialList(BarSizeComboBox, CountryLookup.Project3D.RebarSteel)
        MaterialRoutines.UpdateMaterialList(GradeComboBox, CountryLookup.Project3D.Steel)
        Me.PileSpacingX = CountryLookup.DesignSections(Me.SectionIndex).ProjectInfo.Left
        Me.PileSpacingY = CountryLookup.DesignSections(Me.SectionIndex).ProjectInfo.Right
        footing.Copy(Me._footing, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
        DetailPanel.Visible = BinaryResources.GetInt(1) <> 0
        UpdateMyForm(footing, formIndex)
        UpdateSlabReinfGeneral()
        UpdateSlabStripFormData(Me._footing)
        ShowDialog()
        Try
            If GetVals Then
                If UnitConversions.IsCalculated Then
                    Dim msg As String = TextDecoder.Decode("", 57453) & TextDecoder.Decode("", 60085)
                    Beep()
                    If MsgBox(msg, CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 63460)) <> BinaryResources.GetInt(17) Then
                        Return
                    End If
                    UnitConversions.IsCalculated = BinaryResources.GetInt(1) <> 0
                    SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections(Me.SectionIndex), BinaryResources.GetInt(1) <> 0)
                End If
                GetMyForm(footing, formIndex)
                ' Here each load group is recalculated across all stages, with -1 passed as the
                ' stage argument, instead of calling the footing-level method.
                If footing.LoadType = BinaryResources.GetInt(0) Then
                    For Each loadGroup As Loads.LoadGroup In footing.MyLoads
                        loadGroup.CalculateAllLoadsAllStages(CountryLookup.DesignSections(Me.SectionIndex), -1)
                    Next
                End If
                SummaryTableBuilder.ExamineAllLinks(Me.SectionIndex, CountryLookup.DesignSections())
            End If
        Catch ex As Exception
            MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 61066))
        End Try
        Try
            Me.Hide()
            MyBase.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Removal and component disposal happen only on an explicit dispose while the components
        ' container exists.
        If disposing AndAlso Me._components IsNot Nothing Then
            If Me.HasChanges And (If(GetVals, 1, 0) = BinaryResources.GetInt(1)) Then
                If Me.ActiveRow = 0 Then
                    CountryLookup.DesignSections(Me.SectionIndex).Footings.Clear()
                Else
                    ' Unlike the constructor, this indexes from ActiveRow rather than from the end
                    ' of the list.
                    CountryLookup.DesignSections(Me.SectionIndex).Footings.RemoveAt(Me.ActiveRow - BinaryResources.GetInt(0))
                End If
            End If
            Me._components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
