''' <summary>
''' Runs a modal editor for the project's CPT soundings, working on the form-level list FormCPTs
''' rather than on the project's records directly. The Integer constructor fills FormCPTs from
''' CountryLookup.Project3D.CptRecords through copyCPTlogs, mirrors the names into CptListBox, shows
''' the dialog, and after it closes writes FormCPTs back and calls ExamineAllLinks when GetvaluesB
''' is True. Selecting a list entry pushes that sounding into the text boxes and grids through
''' UpdateCPTform. Validating handlers reject bad input and Validated handlers write accepted values
''' into FormCPTs at CptListBox.SelectedIndex, so the list box entries and FormCPTs must stay in the
''' same order through every import, rename and delete. The import handlers append a parsed sounding
''' to both lists, and the process button recomputes properties of the selected one.
''' </summary>
Public Class FRM_CPT2

    ''' <summary>
    ''' Lower bound for the water depth, test depth and Nkt boxes and for most numeric grid columns;
    ''' zero itself is accepted, only values below it are rejected.
    ''' </summary>
    Private Const MinCptValue As Double = 0
    ''' <summary>
    ''' Lower bound used only for the MeanOCR column (case 8) in DGR_CellValidated, so an entry such
    ''' as 0.5 is not stored there.
    ''' </summary>
    Private Const MinOcrValue As Double = 1
    ''' <summary>
    ''' Upper bound applied to the start and end depth columns (0 and 1), so a depth of 12000 is not
    ''' stored while 10000 is.
    ''' </summary>
    Private Const MaxCptDepth As Double = 10000
    ''' <summary>
    ''' Upper bound for every other range-checked numeric grid column; it is large enough that in
    ''' practice only the lower bound decides.
    ''' </summary>
    Private Const MaxCptValue As Double = 1.0E+30

    ''' <summary>
    ''' Working copy of the soundings edited by this form; item i always corresponds to CptListBox
    ''' item i, and every handler indexes it by CptListBox.SelectedIndex.
    ''' </summary>
    Dim FormCPTs As New List(Of CptAnalysis.CptSounding)
    ''' <summary>
    ''' Read after ShowDialog returns: while True, the edited list is written back into the project
    ''' and links are re-examined. It starts True and the OK handler sets it True again.
    ''' </summary>
    Public GetvaluesB As Boolean = True
    ''' <summary>
    ''' Set False while UpdateCPTList is rebuilding the list box and True once the rebuild has
    ''' finished.
    ''' </summary>
    Dim AlreadyInW As Boolean

    ''' <summary>
    ''' Builds the form only to register its controls into the given XML node; it loads no CPT data
    ''' and does not show the dialog. Localization must follow InitializeComponent because the
    ''' controls exist only after that call.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' The whole editing session runs inside this constructor: it loads, shows the dialog modally,
    ''' and commits after the dialog is hidden. n is the list index to select first.
    ''' </summary>
    Public Sub New(n As Integer)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        InitFormLocale()
        ' Starts from the selected load case and resolves it through GetMyDSparent; the resulting
        ' design section index supplies the default value below and is passed to ExamineAllLinks
        ' on commit.
        Dim myds As Integer = UnitConversions.SelectedLoadCase
        myds = GetMyDSparent(MOD_3D_Project.DesignSections, myds)

        Dim tx As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()
        ' The ProjectInfo2 overload is chosen here because tx is typed ProjectInfo2. Header
        ' suffixes are appended to the existing header text, so this must run only once per form
        ' instance or the unit text would repeat.
        ChangeGRDcptHeadersUnits(tx)

        ' cp serves only as the object whose copyCPTlogs moves records between the project list
        ' and FormCPTs, both on load and on commit.
        Dim cp As New CptAnalysis.CptSounding(1)

        ' With no record list, or an empty one, the editing controls stay disabled until an import
        ' calls EnableCPTforms(True).
        If CountryLookup.Project3D.CptRecords IsNot Nothing Then

            If CountryLookup.Project3D.CptRecords.Count > 0 Then

                ' Fills FormCPTs from the project's records; the reverse call after ShowDialog
                ' writes them back, so edits reach the project only on commit.
                cp.copyCPTlogs(CountryLookup.Project3D.CptRecords, FormCPTs)
                ' Rebuilds the list box from FormCPTs in the same order, establishing the index
                ' alignment every handler relies on.
                UpdateCPTList(FormCPTs)

                ' Math.Max turns a negative n into 0; an n past the end makes SelectedIndex throw,
                ' which is swallowed and leaves nothing selected (for example n = 5 with 3
                ' records). A valid assignment raises SelectedIndexChanged, which loads that
                ' sounding into the form.
                Try
                    CptListBox.SelectedIndex = Math.Max(n, 0)
                Catch ex As Exception
                End Try
            Else
                EnableCPTforms(False)
            End If

        Else
            EnableCPTforms(False)
        End If
        ' The default value comes from the Y of the first left-surface point of the first stage of
        ' design section myds; the run handler reads it back when ValueCheckBox is checked.
        ValueTextBox.Text = MOD_3D_Project.DesignSections(myds).Stages(0).LeftSurface(0).Y

        ' Blocks until one of the buttons calls Hide, which ends the modal loop and lets the
        ' commit below run.
        Me.ShowDialog()


        ' Any exception during write-back or ExamineAllLinks is swallowed, so the constructor
        ' still returns normally even when the commit fails partway.
        Try
            If GetvaluesB Then
                cp.copyCPTlogs(FormCPTs, CountryLookup.Project3D.CptRecords)
                Call MOD_DesignSection.ExamineAllLinks(myds, MOD_3D_Project.DesignSections)
            End If

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Turns all editing controls on or off together; called with False when there are no records
    ''' and with True after a successful import.
    ''' </summary>
    Public Sub EnableCPTforms(ByRef B As Boolean)
        CptDataGroup.Enabled = B
        GridGroup.Enabled = B
        DeleteButton.Enabled = B
        CptListBox.Enabled = B
    End Sub
    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)
    End Sub
    ''' <summary>
    ''' Runs only after TXTname_Validating let the text through. It clears the error marker, then
    ''' renames the list entry and the matching FormCPTs item at the same index.
    ''' </summary>
    Private Sub TXTname_Validated(a As Object, b As System.EventArgs) Handles NameTextBox.Validated
        ValidationErrors.SetError(a, "")

        Dim mytext As String = a.Text
        Dim myind As Integer = Me.CptListBox.SelectedIndex
        Dim myItemName As String
        Try
            For j = 0 To CptListBox.Items.Count - 1
                If StrComp(mytext, myItemName, CompareMethod.Text) = 0 Then
                    Throw New Exception("Name already assigned")
                End If
            Next

            ' With no selection myind is -1, this assignment throws, and the catch shows the
            ' message on the name box instead of renaming anything.
            Me.CptListBox.Items(myind) = mytext
            ' Keeps the edited sounding selected after its list entry text is replaced.
            CptListBox.SelectedIndex = myind
            NameTextBox.Text = mytext
            ' Writes to FormCPTs at the same index as the list entry, preserving the alignment
            ' between the two lists.
            FormCPTs(myind).Name = mytext
        Catch ex As Exception
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rejects a name already used by another entry, ignoring case; the entry being edited is
    ''' skipped so that keeping the current name is allowed.
    ''' </summary>
    Private Sub TXTname_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles NameTextBox.Validating
        Dim mycount As Integer = CptListBox.Items.Count
        Dim i As Integer
        Dim myind As Integer = CptListBox.SelectedIndex
        Try
            Dim mytext As String = a.Text
            Dim myItemName As String
            For i = 1 To mycount
                myItemName = CptListBox.Items(i - 1)
                ' The tail parses as (myind = (i - 1)) = False, meaning "not the edited entry".
                ' Example: entries "CPT 1" and "CPT 2", editing index 1 and typing "cpt 1": at i =
                ' 1 the names match and 1 = 0 is False, so the exception is thrown; at i = 2 the
                ' edited entry itself gives True = False, so no exception.
                If StrComp(mytext.ToUpper, myItemName.ToUpper, CompareMethod.Text) = 0 And myind = (i - 1) = False Then
                    Throw New Exception("Name already assigned")
                End If
            Next

        Catch ex As Exception
            ' Cancelling keeps focus in the name box and stops Validated from running, so the
            ' rejected name never reaches the list or FormCPTs.
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only after the water depth passed validation; the text is converted implicitly to the
    ''' property's type. The handler expects a sounding to be selected.
    ''' </summary>
    Private Sub TXTWaterDepth_Validated(a As Object, b As System.EventArgs) Handles WaterDepthTextBox.Validated

        ValidationErrors.SetError(a, "")
        Dim mytext As String = a.Text
        Dim myind As Integer = Me.CptListBox.SelectedIndex
        FormCPTs.Item(myind).WaterDepth = a.Text
    End Sub
    ''' <summary>
    ''' Validation runs in three stages: UnitConversions.ValidateNumber, then a conversion to
    ''' Double, then the range check. A failed conversion cancels but leaves myNumber at 0, so the
    ''' range check passes and the cancel still stands. "-2" reaches the check and is rejected with
    ''' the message below.
    ''' </summary>
    Private Sub TXTWaterDepth_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles WaterDepthTextBox.Validating
        Dim myNumber As Double
        Try

            UnitConversions.ValidateNumber(a)
            Try
                myNumber = a.Text
            Catch ex As Exception
                b.Cancel = True
                ValidationErrors.SetError(a, ex.Message)
            End Try

            ' Only values below MinCptValue are rejected, so 0 is accepted.
            If myNumber < MinCptValue Then
                Throw New Exception("Water depth is deeper than Sounding Zero")
            End If

        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the validated test depth text into the selected sounding's Test_Depth.
    ''' </summary>
    Private Sub TXTtestDepth_Validated(a As Object, b As System.EventArgs) Handles TestDepthTextBox.Validated

        ValidationErrors.SetError(a, "")
        Dim mytext As String = a.Text
        Dim myind As Integer = Me.CptListBox.SelectedIndex
        FormCPTs.Item(myind).Test_Depth = a.Text
    End Sub
    ''' <summary>
    ''' Follows the same three-stage pattern as the water depth validator, with its own message for
    ''' negative values.
    ''' </summary>
    Private Sub TXTtestDepth_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles TestDepthTextBox.Validating
        Dim myNumber As Double
        Try

            UnitConversions.ValidateNumber(a)
            Try
                myNumber = a.Text
            Catch ex As Exception
                b.Cancel = True
                ValidationErrors.SetError(a, ex.Message)
            End Try

            If myNumber < MinCptValue Then
                Throw New Exception("Test depth is deeper than Sounding Zero")
            End If

        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the validated Nkt text into the selected sounding's BearingCapacityFactor.
    ''' </summary>
    Private Sub TXTNkt_Validated(a As Object, b As System.EventArgs) Handles NktTextBox.Validated

        ValidationErrors.SetError(a, "")
        Dim mytext As String = a.Text
        Dim myind As Integer = Me.CptListBox.SelectedIndex
        FormCPTs.Item(myind).BearingCapacityFactor = a.Text
    End Sub
    ''' <summary>
    ''' Same three-stage pattern as the depth validators; Nkt of 0 passes and any negative value is
    ''' cancelled.
    ''' </summary>
    Private Sub TXT_Nkt_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles NktTextBox.Validating
        Dim myNumber As Double
        Try

            UnitConversions.ValidateNumber(a)
            Try
                myNumber = a.Text
            Catch ex As Exception
                b.Cancel = True
                ValidationErrors.SetError(a, ex.Message)
            End Try

            If myNumber < MinCptValue Then
                Throw New Exception("Nkt must not be negative")
            End If

        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gives both unit labels the same text, a.Finish.
    ''' </summary>
    Private Sub UpdateMyUnits(a As ProjectInfoHelper.ProjectInfo2)
        Dim myU1 As String = a.Finish

        Dim myU2 As String = a.Finish
        Me.WaterUnitLabel.Text = myU1
        Me.DepthUnitLabel.Text = myU2
    End Sub
    ''' <summary>
    ''' Clears and refills the list box from a, so item j holds a(j).Name. Clearing the items also
    ''' drops the current selection.
    ''' </summary>
    Private Sub UpdateCPTList(ByRef a As List(Of CptAnalysis.CptSounding))
        Me.AlreadyInW = False
        Dim mycount As Integer
        mycount = a.Count
        CptListBox.Items.Clear()
        For j = 1 To mycount
            CptListBox.Items.Add(a(j - 1).Name)
        Next
        Me.AlreadyInW = True
    End Sub
    ''' <summary>
    ''' Pushes one sounding's scalar fields into the text boxes and then rebuilds the grids. An
    ''' empty name is replaced by "Nothing" and written back into the sounding itself, so merely
    ''' selecting an unnamed sounding renames it.
    ''' </summary>
    Private Sub UpdateCPTform(a As CptAnalysis.CptSounding)
        Dim myfname As String


        SampleCountTextBox.Text = a.Number_of_Samples
        WaterDepthTextBox.Text = a.WaterDepth
        TestDepthTextBox.Text = a.Test_Depth
        NktTextBox.Text = a.BearingCapacityFactor


        Try
            If a.Name = "" Then
                myfname = "Nothing"
                a.Name = myfname
            End If

            NameTextBox.Text = a.Name

        Catch ex As Exception

        End Try

        ' Grid errors are swallowed here, so the text boxes stay filled even when the sounding's
        ' log points cannot be laid out.
        Try
            UpdateGrids(a)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Clears both grids and adds one row per LogPoints entry. For example, an upper bound of 4
    ''' gives five rows in each grid: DetailsGrid rows get 30 empty cells and SummaryGrid rows 12.
    ''' </summary>
    Private Sub UpdateGrids(ByRef a As CptAnalysis.CptSounding)

        Dim uperBound As Integer
        Dim row As Integer
        Dim IsSampler = Me.ApplyCheckBox.Checked

        Me.DetailsGrid.Rows.Clear()
        Me.SummaryGrid.Rows.Clear()

        ' Requires LogPoints to be a non-null array; a Nothing array throws here.
        uperBound = a.LogPoints.GetUpperBound(0)
        Dim myrawtext(29, uperBound) As String
        Dim myitem(29) As String
        Dim myitemNormal(11) As String
        For row = 0 To uperBound
            ' Passing the String array through the ParamArray overload supplies one value per
            ' cell, so the array length sets the cell count of each row.
            Me.DetailsGrid.Rows.Add(myitem)
            Me.SummaryGrid.Rows.Add(myitemNormal)
        Next ' row

    End Sub
    ''' <summary>
    ''' Copies the form back into the sounding. The name box is first overwritten from a.Name, so
    ''' the stored name ends up as the sounding's own name, or "Nothing" when it is empty.
    ''' </summary>
    Private Sub GetCPTform(ByRef a As CptAnalysis.CptSounding)

        NameTextBox.Text = a.Name
        Dim MyName As String
        If NameTextBox.Text = "" Then
            MyName = "Nothing"
        Else
            MyName = NameTextBox.Text
        End If

        a.Name = MyName
        ' These implicit conversions from text rely on the boxes holding numbers that the
        ' validators already accepted.
        a.WaterDepth = WaterDepthTextBox.Text
        a.Test_Depth = TestDepthTextBox.Text

        For j = 0 To Me.DetailsGrid.Rows.Count
            ' Grid column k of row j maps to one LogPoints(j) field, in the order column 0
            ' StartDepth through column 29 StdDevSuRatio.
            a.LogPoints(j).StartDepth = Me.DetailsGrid(0, j).Value
            a.LogPoints(j).EndDepth = Me.DetailsGrid(1, j).Value
            a.LogPoints(j).Color = Me.DetailsGrid(2, j).Value
            a.LogPoints(j).MeanQt = Me.DetailsGrid(3, j).Value
            a.LogPoints(j).MeanFriction = Me.DetailsGrid(4, j).Value
            a.LogPoints(j).MeanPhi = Me.DetailsGrid(5, j).Value
            a.LogPoints(j).MeanSu = Me.DetailsGrid(6, j).Value
            a.LogPoints(j).MeanGamma = Me.DetailsGrid(7, j).Value
            a.LogPoints(j).MeanOCR = Me.DetailsGrid(8, j).Value
            a.LogPoints(j).MeanEs = Me.DetailsGrid(9, j).Value
            a.LogPoints(j).MeanDr = Me.DetailsGrid(10, j).Value
            a.LogPoints(j).MeanN60 = Me.DetailsGrid(11, j).Value
            a.LogPoints(j).MeanIc = Me.DetailsGrid(12, j).Value
            a.LogPoints(j).MeanG0 = Me.DetailsGrid(13, j).Value
            a.LogPoints(j).MeanKsbt = Me.DetailsGrid(14, j).Value
            a.LogPoints(j).MeanSuRatio = Me.DetailsGrid(15, j).Value
            a.LogPoints(j).SBTnDescription = Me.DetailsGrid(16, j).Value
            a.LogPoints(j).SBTn = Me.DetailsGrid(17, j).Value
            a.LogPoints(j).StdDevSu = Me.DetailsGrid(18, j).Value
            a.LogPoints(j).StdDevPhi = Me.DetailsGrid(19, j).Value
            a.LogPoints(j).StdDevDr = Me.DetailsGrid(20, j).Value
            a.LogPoints(j).StdDevQt = Me.DetailsGrid(21, j).Value
            a.LogPoints(j).StdDevOCR = Me.DetailsGrid(22, j).Value
            a.LogPoints(j).StdDevN60 = Me.DetailsGrid(23, j).Value
            a.LogPoints(j).StdDevM = Me.DetailsGrid(24, j).Value
            a.LogPoints(j).StdDevKsbt = Me.DetailsGrid(25, j).Value
            a.LogPoints(j).StdDevGamma = Me.DetailsGrid(26, j).Value
            a.LogPoints(j).StdDevFriction = Me.DetailsGrid(27, j).Value
            a.LogPoints(j).StdDevG0 = Me.DetailsGrid(28, j).Value
            a.LogPoints(j).StdDevSuRatio = Me.DetailsGrid(29, j).Value

        Next

    End Sub
    ''' <summary>
    ''' A SelectedIndex of -1, for example after a clear or after the last entry is deleted, only
    ''' disables Delete and leaves the form showing whatever it held before.
    ''' </summary>
    Private Sub LST_CPT_SelectedIndexChanged(a As Object, b As System.EventArgs) Handles CptListBox.SelectedIndexChanged
        Try

            Dim myind As Integer = CptListBox.SelectedIndex
            If myind < 0 Then
                DeleteButton.Enabled = False
                Exit Sub
            Else
                DeleteButton.Enabled = True
            End If
            ' Loads the sounding at the same index into the form. Any exception in loading also
            ' disables Delete.
            UpdateCPTform(FormCPTs.Item(myind))
        Catch ex As Exception
            DeleteButton.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Any Units value other than "English" falls to the metric branch. Like the other overload, it
    ''' appends suffixes to the current header text, so each call adds another suffix.
    ''' </summary>
    Private Sub ChangeGRDcptHeadersUnits(ByRef a As CptAnalysis.CptSounding)

        If a.Units = "English" Then
            DepthUnitLabel.Text = "ft"
            WaterUnitLabel.Text = "ft"
            ValueUnitLabel.Text = "ft"
            DetailsStartDepthColumn.HeaderText = DetailsStartDepthColumn.HeaderText & " [ft]"
            DetailsEndDepthColumn.HeaderText = DetailsEndDepthColumn.HeaderText & " [ft]"
            DetailsColorColumn.HeaderText = DetailsColorColumn.HeaderText
            DetailsMeanQtColumn.HeaderText = DetailsMeanQtColumn.HeaderText & " [tsf]"
            DetailsMeanFrictionColumn.HeaderText = DetailsMeanFrictionColumn.HeaderText & " [psf]"
            DetailsMeanPhiColumn.HeaderText = DetailsMeanPhiColumn.HeaderText & " [deg]"
            DetailsMeanSuColumn.HeaderText = DetailsMeanSuColumn.HeaderText & " [psf]"
            DetailsMeanGammaColumn.HeaderText = DetailsMeanGammaColumn.HeaderText & " [pcf]"
            DetailsMeanOcrColumn.HeaderText = DetailsMeanOcrColumn.HeaderText
            DetailsMeanEsColumn.HeaderText = DetailsMeanEsColumn.HeaderText & " [tsf]"
            DetailsMeanDrColumn.HeaderText = DetailsMeanDrColumn.HeaderText
            DetailsMeanN60Column.HeaderText = DetailsMeanN60Column.HeaderText
            DetailsMeanIcColumn.HeaderText = DetailsMeanIcColumn.HeaderText
            DetailsMeanG0Column.HeaderText = DetailsMeanG0Column.HeaderText
            DetailsMeanKsbtColumn.HeaderText = DetailsMeanKsbtColumn.HeaderText & " [unitless]"
            DetailsMeanSuRatioColumn.HeaderText = DetailsMeanSuRatioColumn.HeaderText
            DetailsSbtnDescriptionColumn.HeaderText = DetailsSbtnDescriptionColumn.HeaderText
            DetailsSbtnColumn.HeaderText = DetailsSbtnColumn.HeaderText
            DetailsStdDevSuColumn.HeaderText = DetailsStdDevSuColumn.HeaderText
            DetailsStdDevPhiColumn.HeaderText = DetailsStdDevPhiColumn.HeaderText & " [psf]"
            DetailsStdDevDrColumn.HeaderText = DetailsStdDevDrColumn.HeaderText & " [deg]"
            DetailsStdDevN60Column.HeaderText = DetailsStdDevN60Column.HeaderText
            DetailsStdDevQtColumn.HeaderText = DetailsStdDevQtColumn.HeaderText & " [tsf]"
            DetailsStdDevOcrColumn.HeaderText = DetailsStdDevOcrColumn.HeaderText
            DetailsStdDevMColumn.HeaderText = DetailsStdDevMColumn.HeaderText
            DetailsStdDevKsbtColumn.HeaderText = DetailsStdDevKsbtColumn.HeaderText
            DetailsStdDevGammaColumn.HeaderText = DetailsStdDevGammaColumn.HeaderText & " [unitless]"
            DetailsStdDevFrictionColumn.HeaderText = DetailsStdDevFrictionColumn.HeaderText & " [pcf]"
            DetailsStdDevG0Column.HeaderText = DetailsStdDevG0Column.HeaderText & " [psf]"
            DetailsStdDevSuRatioColumn.HeaderText = DetailsStdDevSuRatioColumn.HeaderText
            DetailsStdDevEsColumn.HeaderText = DetailsStdDevEsColumn.HeaderText
            DetailsRemarkColumn.HeaderText = DetailsRemarkColumn.HeaderText & " [tsf]"

        Else
            DepthUnitLabel.Text = "m"
            WaterUnitLabel.Text = "m"
            ValueUnitLabel.Text = "m"
            DetailsStartDepthColumn.HeaderText = DetailsStartDepthColumn.HeaderText & " [m]"
            DetailsEndDepthColumn.HeaderText = DetailsEndDepthColumn.HeaderText & " [m]"
            DetailsColorColumn.HeaderText = DetailsColorColumn.HeaderText
            DetailsMeanQtColumn.HeaderText = DetailsMeanQtColumn.HeaderText & " [MPa]"
            DetailsMeanFrictionColumn.HeaderText = DetailsMeanFrictionColumn.HeaderText & " [Kpa]"
            DetailsMeanPhiColumn.HeaderText = DetailsMeanPhiColumn.HeaderText & " [deg]"
            DetailsMeanSuColumn.HeaderText = DetailsMeanSuColumn.HeaderText & " [Kpa]"
            DetailsMeanGammaColumn.HeaderText = DetailsMeanGammaColumn.HeaderText & " [kN/m3]"
            DetailsMeanOcrColumn.HeaderText = DetailsMeanOcrColumn.HeaderText
            DetailsMeanEsColumn.HeaderText = DetailsMeanEsColumn.HeaderText & " [MPa]"
            DetailsMeanDrColumn.HeaderText = DetailsMeanDrColumn.HeaderText
            DetailsMeanN60Column.HeaderText = DetailsMeanN60Column.HeaderText
            DetailsMeanIcColumn.HeaderText = DetailsMeanIcColumn.HeaderText
            DetailsMeanG0Column.HeaderText = DetailsMeanG0Column.HeaderText
            DetailsMeanKsbtColumn.HeaderText = DetailsMeanKsbtColumn.HeaderText & " [unitless]"
            DetailsMeanSuRatioColumn.HeaderText = DetailsMeanSuRatioColumn.HeaderText
            DetailsSbtnDescriptionColumn.HeaderText = DetailsSbtnDescriptionColumn.HeaderText
            DetailsSbtnColumn.HeaderText = DetailsSbtnColumn.HeaderText
            DetailsStdDevSuColumn.HeaderText = DetailsStdDevSuColumn.HeaderText
            DetailsStdDevPhiColumn.HeaderText = DetailsStdDevPhiColumn.HeaderText & " [Kpa]"
            DetailsStdDevDrColumn.HeaderText = DetailsStdDevDrColumn.HeaderText & " [deg]"
            DetailsStdDevN60Column.HeaderText = DetailsStdDevN60Column.HeaderText
            DetailsStdDevQtColumn.HeaderText = DetailsStdDevQtColumn.HeaderText & " [Mpa]"
            DetailsStdDevOcrColumn.HeaderText = DetailsStdDevOcrColumn.HeaderText
            DetailsStdDevMColumn.HeaderText = DetailsStdDevMColumn.HeaderText
            DetailsStdDevKsbtColumn.HeaderText = DetailsStdDevKsbtColumn.HeaderText
            DetailsStdDevGammaColumn.HeaderText = DetailsStdDevGammaColumn.HeaderText & " [unitless]"
            DetailsStdDevFrictionColumn.HeaderText = DetailsStdDevFrictionColumn.HeaderText & " [kN/m3]"
            DetailsStdDevG0Column.HeaderText = DetailsStdDevG0Column.HeaderText & " [Kpa]"
            DetailsStdDevSuRatioColumn.HeaderText = DetailsStdDevSuRatioColumn.HeaderText
            DetailsStdDevEsColumn.HeaderText = DetailsStdDevEsColumn.HeaderText
            DetailsRemarkColumn.HeaderText = DetailsRemarkColumn.HeaderText & " [MPa]"

        End If
    End Sub
    ''' <summary>
    ''' Builds unit labels and header suffixes from project info fields: Panel for the depth labels
    ''' and columns, Grade, Hardener and Coating for the others, and fixed "[deg]" and "[-]" for
    ''' some columns. Columns assigned to themselves keep their header unchanged.
    ''' </summary>
    Private Sub ChangeGRDcptHeadersUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)
        DepthUnitLabel.Text = a.Panel
        WaterUnitLabel.Text = a.Panel
        ValueUnitLabel.Text = a.Panel
        DetailsStartDepthColumn.HeaderText = DetailsStartDepthColumn.HeaderText & " [" & a.Panel & "]"
        DetailsEndDepthColumn.HeaderText = DetailsEndDepthColumn.HeaderText & " [" & a.Panel & "]"
        DetailsColorColumn.HeaderText = DetailsColorColumn.HeaderText
        DetailsMeanQtColumn.HeaderText = DetailsMeanQtColumn.HeaderText & " [" & a.Grade & "]"
        DetailsMeanFrictionColumn.HeaderText = DetailsMeanFrictionColumn.HeaderText & " [" & a.Grade & "]"
        DetailsMeanPhiColumn.HeaderText = DetailsMeanPhiColumn.HeaderText & " [deg]"
        DetailsMeanSuColumn.HeaderText = DetailsMeanSuColumn.HeaderText & " [" & a.Grade & "]"
        DetailsMeanGammaColumn.HeaderText = DetailsMeanGammaColumn.HeaderText & " [" & a.Hardener & "]"
        DetailsMeanOcrColumn.HeaderText = DetailsMeanOcrColumn.HeaderText
        DetailsMeanEsColumn.HeaderText = DetailsMeanEsColumn.HeaderText & " [" & a.Grade & "]"
        DetailsMeanDrColumn.HeaderText = DetailsMeanDrColumn.HeaderText
        DetailsMeanN60Column.HeaderText = DetailsMeanN60Column.HeaderText
        DetailsMeanIcColumn.HeaderText = DetailsMeanIcColumn.HeaderText
        DetailsMeanG0Column.HeaderText = DetailsMeanG0Column.HeaderText
        DetailsMeanKsbtColumn.HeaderText = DetailsMeanKsbtColumn.HeaderText & " [" & a.Panel & "]"
        DetailsMeanSuRatioColumn.HeaderText = DetailsMeanSuRatioColumn.HeaderText
        DetailsSbtnDescriptionColumn.HeaderText = DetailsSbtnDescriptionColumn.HeaderText
        DetailsSbtnColumn.HeaderText = DetailsSbtnColumn.HeaderText
        DetailsStdDevSuColumn.HeaderText = DetailsStdDevSuColumn.HeaderText
        DetailsStdDevPhiColumn.HeaderText = DetailsStdDevPhiColumn.HeaderText & " [" & a.Grade & "]"
        DetailsStdDevDrColumn.HeaderText = DetailsStdDevDrColumn.HeaderText & " [deg]"
        DetailsStdDevN60Column.HeaderText = DetailsStdDevN60Column.HeaderText
        DetailsStdDevQtColumn.HeaderText = DetailsStdDevQtColumn.HeaderText & " [" & a.Grade & "]"
        DetailsStdDevOcrColumn.HeaderText = DetailsStdDevOcrColumn.HeaderText
        DetailsStdDevMColumn.HeaderText = DetailsStdDevMColumn.HeaderText
        DetailsStdDevKsbtColumn.HeaderText = DetailsStdDevKsbtColumn.HeaderText
        DetailsStdDevGammaColumn.HeaderText = DetailsStdDevGammaColumn.HeaderText & " [-]"
        DetailsStdDevFrictionColumn.HeaderText = DetailsStdDevFrictionColumn.HeaderText & " [" & a.Coating & "]"
        DetailsStdDevG0Column.HeaderText = DetailsStdDevG0Column.HeaderText & " [" & a.Grade & "]"
        DetailsStdDevSuRatioColumn.HeaderText = DetailsStdDevSuRatioColumn.HeaderText
        DetailsStdDevEsColumn.HeaderText = DetailsStdDevEsColumn.HeaderText
        DetailsRemarkColumn.HeaderText = DetailsRemarkColumn.HeaderText & " [" & a.Grade & "]"
    End Sub
    ''' <summary>
    ''' Hides without touching GetvaluesB, so whether the constructor commits depends on the flag's
    ''' current value.
    ''' </summary>
    Private Sub Button2_Click(a As Object, b As System.EventArgs) Handles CloseButton.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Sets the commit flag before hiding, so the constructor writes FormCPTs back after ShowDialog
    ''' returns. BTN_Ok_Click also handles this button and hides the form as well.
    ''' </summary>
    Private Sub Button1_Click(a As Object, b As System.EventArgs) Handles OkButton.Click
        GetvaluesB = True
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Removes the entry from FormCPTs and from the list box at the same index, keeping the two
    ''' aligned.
    ''' </summary>
    Private Sub Button3_Click(a As Object, b As System.EventArgs) Handles DeleteButton.Click
        Try
            Dim myind As Integer = Me.CptListBox.SelectedIndex
            FormCPTs.RemoveAt(myind)
            Me.DetailsGrid.Rows.Clear()

            CptListBox.Items.RemoveAt(myind)
            ' Selects the entry that moved into the gap, or the new last entry. Deleting index 2
            ' of 3 selects min(2, 1) = 1; deleting the only entry gives min(0, -1) = -1, which
            ' clears the selection and disables Delete through SelectedIndexChanged. With no
            ' selection RemoveAt(-1) throws and the catch ignores it.
            Me.CptListBox.SelectedIndex = Math.Min(myind, CptListBox.Items.Count - 1)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Handles both the run and review buttons. The sender's Tag is converted to Double when
    ''' possible, and a failed conversion is ignored.
    ''' </summary>
    Private Sub Button4_Click(a As Object, b As System.EventArgs) Handles RunButton.Click, ReviewButton.Click
        Dim myth As Double

        Dim IsSampler = Me.ApplyCheckBox.Checked
        Dim TestSampler As Double

        Try
            myth = a.Tag
        Catch ex As Exception

        End Try

        Try
            Dim CDz As Integer = CptListBox.SelectedIndex
            Dim StDev As New CptAnalysis.CptImporter
            Dim result As MsgBoxResult
            ' A Yes/No confirmation; everything after it runs only on Yes.
            result = MsgBox("Please Note that you are about to start the automated CPT Processing process (clustering) for " & vbNewLine &
                            "Some functions being SBT (Soil Behavior Type) function, NKT factor as per input, on ""Project Info"" " & vbNewLine &
                            "CPT Liquefaction Density Ratio (based on routine Robertson and Wride 1998) " & vbNewLine &
                            "for strata with SBT inside the set values, " & vbNewLine &
                            "BUT NOT the part of the CPT near surface or close to the bottom elevation of the ""Sounding Zero """, MsgBoxStyle.YesNo, "CPT's Processing")


            If result = MsgBoxResult.Yes Then
                ' When ValueCheckBox is checked, the value box text is converted to Double; a
                ' non-numeric entry throws and is swallowed by the outer catch, so the wait
                ' message is then not shown.
                If ValueCheckBox.Checked Then
                    TestSampler = ValueTextBox.Text
                End If
                MsgBox("This process may take a while, please be patient" & vbNewLine &
                      " and do not enter to this section until  ""Ready "" message appears", MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Converts the cell's current Value through its string form. A Nothing value or non-numeric
    ''' text throws, which cancels the edit and puts the error marker on the grid.
    ''' </summary>
    Private Sub DGR_CellValidating(a As Object, b As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DetailsGrid.CellValidating
        Dim mydouble As Double
        Dim myMinT As Double = MinCptValue
        Dim colm As Integer = b.ColumnIndex
        Dim row As Integer = b.RowIndex


        Try
            mydouble = a(colm, row).Value.ToString
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try

        Try

        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' For each column it first keeps the stored field as text, then converts the cell. In range,
    ''' the value goes into the selected sounding and back into the cell as a number; out of range,
    ''' nothing is stored and the cell keeps the entered text; a failed conversion restores the
    ''' stored text. The reads before each Try expect a valid selection and a row inside LogPoints.
    ''' </summary>
    Private Sub DGR_CellValidated(a As Object, b As System.Windows.Forms.DataGridViewCellEventArgs) Handles DetailsGrid.CellValidated
        Dim colm As Integer = b.ColumnIndex
        Dim row As Integer = b.RowIndex
        Dim myctext As String
        Dim myvalue, myMinT, myMaxT As Double
        Dim myind As Integer = CptListBox.SelectedIndex
        Dim myText As String

        Select Case colm
            Case Is = 0
                myMinT = MinCptValue
                myMaxT = MaxCptDepth
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StartDepth)
                Try
                    myvalue = a(colm, row).Value.ToString
                    ' Parses as (myvalue >= myMinT) = True And (myvalue <= myMaxT) = True; And
                    ' evaluates both sides, so this is a plain inclusive range test, e.g. 0 and
                    ' 10000 both pass for depths.
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StartDepth = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 1
                myMinT = MinCptValue
                myMaxT = MaxCptDepth
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).EndDepth)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).EndDepth = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 2
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).Color)

                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        ' CInt rounds to the nearest integer, with halves going to even, so 2.5
                        ' stores 2 and 3.5 stores 4, while the cell shows the unrounded value.
                        FormCPTs.Item(myind).LogPoints(row).Color = CInt(myvalue)
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 3
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanQt)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanQt = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 4
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanFriction)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanFriction = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 5
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanPhi)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanPhi = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 6
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanSu)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanSu = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 7
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanGamma)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanGamma = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 8
                ' The only column with a lower bound of 1 rather than 0; an OCR of 1 is accepted
                ' and 0.9 is not stored.
                myMinT = MinOcrValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanOCR)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanOCR = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 9
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanEs)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanEs = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 10
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanDr)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanDr = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 11
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanN60)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanN60 = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 12
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanIc)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanIc = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 13
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanG0)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanG0 = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 14
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanKsbt)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanKsbt = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 15
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanSuRatio)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanSuRatio = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 16
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).MeanM)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).MeanM = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 17
                ' A text column with no range check: any value that has a string form is stored as
                ' entered, and only a Nothing value restores the old text.
                myText = FormCPTs.Item(myind).LogPoints(row).SBTnDescription

                Try
                    myctext = a(colm, row).Value.ToString
                    FormCPTs.Item(myind).LogPoints(row).SBTnDescription = myctext
                    Me.DetailsGrid(colm, row).Value = myctext
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 18
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).SBTn)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        ' Stored as an integer through CInt, with the same round-half-to-even rule
                        ' as the colour column.
                        FormCPTs.Item(myind).LogPoints(row).SBTn = CInt(myvalue)
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 19
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevSu)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevSu = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 20
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevPhi)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevPhi = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 21
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevDr)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevDr = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try

            Case Is = 22
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevQt)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevQt = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try

            Case Is = 23
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevOCR)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevOCR = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 24
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevN60)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevN60 = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 25
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevM)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevM = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 26
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevKsbt)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevKsbt = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 27
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevGamma)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevGamma = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 28
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevFriction)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevFriction = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 29
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevG0)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevG0 = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 30
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevSuRatio)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevSuRatio = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
            Case Is = 31
                myMinT = MinCptValue
                myMaxT = MaxCptValue
                myText = CStr(FormCPTs.Item(myind).LogPoints(row).StdDevEs)
                Try
                    myvalue = a(colm, row).Value.ToString
                    If myvalue >= myMinT = True And myvalue <= myMaxT = True Then
                        FormCPTs.Item(myind).LogPoints(row).StdDevEs = myvalue
                        Me.DetailsGrid(colm, row).Value = myvalue
                    End If
                Catch ex As Exception
                    Me.DetailsGrid(colm, row).Value = myText
                End Try
        End Select
    End Sub
    ''' <summary>
    ''' Sets the filter for tab and text files and opens the shared file dialog; confirming it
    ''' raises FileOk, handled by OpenfileCPT_Ok.
    ''' </summary>
    Private Sub BTN_ImportGreg_Click(a As Object, b As System.EventArgs) Handles ImportGregButton.Click

        ImportFileDialog.Filter = "Text Files (*.tab;*.txt)|*.tab;*.txt"


        ImportFileDialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Parses the chosen file into a new sounding created with the project's unit system and
    ''' appends it. The parser is chosen only by extension: ".TAB" in any case goes to
    ''' ImportGregDrillingRecord, and every other file, including CSV and Excel picks, goes to
    ''' ImportGeneralTab.
    ''' </summary>
    Private Sub OpenfileCPT_Ok(a As Object, b As System.ComponentModel.CancelEventArgs) Handles ImportFileDialog.FileOk
        Dim myS As Integer = -1
        Dim newCPT As New CptAnalysis.CptSounding(CountryLookup.GeneralInfo.UnitSystem)
        ' FreeFile supplies an unused file number for the VB file functions that the parsers read
        ' through.
        Dim fn As Integer = FreeFile()
        Try
            FileOpen(fn, ImportFileDialog.FileName, OpenMode.Input)


            If ImportFileDialog.FileName.ToUpper.EndsWith(".TAB") Then
                newCPT.ImportGregDrillingRecord(fn, CountryLookup.GeneralInfo)
            Else
                newCPT.ImportGeneralTab(fn, CountryLookup.GeneralInfo)
            End If

            ' myS is set only after parsing, so if the open or parse throws it stays -1 and
            ' nothing is added below.
            myS = Me.FormCPTs.Count
            ' & binds looser than +, giving "CPT " & (count + 1); with two soundings loaded the
            ' new one is named "CPT 3".
            newCPT.Name = "CPT " & myS + 1

            FileClose(fn)
            myS = Me.FormCPTs.Count
        Catch ex As Exception
        Finally
            FileClose(fn)
        End Try
        ' The new sounding goes into both lists at index myS, so selecting myS loads it through
        ' SelectedIndexChanged; the explicit refreshes that follow run after the controls are
        ' enabled.
        If myS >= 0 Then
            Me.FormCPTs.Add(newCPT)
            Me.CptListBox.Items.Add(newCPT.Name)
            CptListBox.SelectedIndex = myS
            EnableCPTforms(True)
            UpdateCPTform(FormCPTs(myS))
            UpdateGrids(FormCPTs(myS))

        End If
    End Sub
    ''' <summary>
    ''' Uses the same dialog and FileOk handler as the other import, offering CSV, Excel and tab
    ''' files; the handler's extension test decides which parser reads them.
    ''' </summary>
    Private Sub BTN_ImportTab_Click(a As Object, b As System.EventArgs) Handles ImportTabButton.Click

        ImportFileDialog.Filter = "CPT data-CSV Files (*.csv)|*.csv|Excel (*.xls;*.xlsx;*.xlsm;*.xltx;*.xltm)|*.xls;*.xlsx;*.xlsm;*.xltx;*.xltm|CPTSEND dropouts (*.tab)|*.tab"

        ImportFileDialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Also handles OkButton, so both this and Button1_Click run on OK; both only hide the form.
    ''' </summary>
    Private Sub BTN_Ok_Click(a As Object, b As System.EventArgs) Handles OkButton.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Recomputes the selected sounding's properties from the project info and the water height of
    ''' design section 0, then reloads the form. With nothing selected it does nothing, and any
    ''' error is shown with its full exception text.
    ''' </summary>
    Private Sub BTN_ProcessCPT_Click(a As Object, b As System.EventArgs) Handles ProcessButton.Click
        Dim ind As Integer = CptListBox.SelectedIndex
        Try
            If ind >= 0 Then
                Dim Z = FormCPTs.Item(ind)

                Z.ProcessProperties(CountryLookup.GeneralInfo, MOD_3D_Project.DesignSections(0).Water.Height)
                UpdateCPTform(FormCPTs(ind))
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "error")

        End Try
    End Sub

End Class
