Option Compare Text

Partial Public Class CptForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working copy of the soundings; its positions match the BoringList items. It is loaded in
    ''' New(n) and copied back to the project only when GetvaluesB is true.
    ''' </summary>
    Private _cptRecords As New List(Of CptAnalysis.CptSounding)
    ''' <summary>
    ''' Starts false, so edits are discarded unless it is set before the dialog returns.
    ''' </summary>
    Public GetvaluesB As Boolean = False

    ''' <summary>
    ''' Localization-export constructor: it builds the controls and writes them into the XML node.
    ''' It loads no soundings and does not show the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        Call InitializeComponent()
        Call InitFormLocale()
        Call FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' Loads, shows the form modally and saves back, all in one call. A negative n is clamped to
    ''' index 0.
    ''' </summary>
    Public Sub New(n As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Call InitFormLocale()

        Dim prj = CountryLookup.Project3D
        Dim uBa As Integer = UnitConversions.SelectedLoadCase
        ' Maps the selected load case to its parent design section, which is used for the surface
        ' level and the link check.
        uBa = MOD_DesignSection.GetMyDSparent(prj.DesignSections, uBa)

        ChangeGRDcptHeadersUnits(CountryLookup.Project3D.GeneralInfo)
        ' CL is used only for copyCPTlogs, in both directions.
        Dim CL As New CptAnalysis.CptSounding(1)

        If prj.CptRecords IsNot Nothing Then
            If prj.CptRecords.Count > 0 Then
                CL.copyCPTlogs(prj.CptRecords, _cptRecords)

                Call UpdateCPTList(_cptRecords)

                Try
                    ' An index past the end of the list throws ArgumentOutOfRangeException, which
                    ' is swallowed and leaves no selection.
                    Me.BoringList.SelectedIndex = Math.Max(n, 0)
                Catch ex As Exception


                End Try

            Else
                ' Only the editing groups, the delete button and the list are disabled; the import
                ' buttons stay usable.
                Call EnableCPTforms(False)
            End If
        Else
            Call EnableCPTforms(False)
        End If

        NameTextBox2.Text = CStr(prj.DesignSections(uBa).Stages(0).LeftSurface(0).Y)

        ' Blocks until the form is hidden or closed; the OK button only hides it.
        Me.ShowDialog()

        Try
            If GetvaluesB Then

                ' Writes the edits back over the project list, then re-examines the section's
                ' links; any error is ignored.
                CL.copyCPTlogs(_cptRecords, prj.CptRecords)
                SummaryTableBuilder.ExamineAllLinks(uBa, prj.DesignSections)

            End If
        Catch ex As Exception

        End Try


    End Sub
    Public Sub EnableCPTforms(ByRef B As Boolean)
        GrpEnable.Enabled = B
        SettingsGroup.Enabled = B
        DeleteCptButton.Enabled = B
        Me.BoringList.Enabled = B
    End Sub
    Private Sub InitFormLocale()

        FormLocalizer.InitFormLocale(Me)

    End Sub

    ' Validations:
    Private Sub TXTname_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles NameTextBox.Validated
        ErrorProvider.SetError(a, "")

        Dim Name As String
        Name = a.Text
        Dim rb As Integer = Me.BoringList.SelectedIndex

        Dim i As Integer
        Dim Itm As String
        Try

            For i = 0 To Me.BoringList.Items.Count - 1
                If StrComp(Name, Itm) = 0 Then
                    Throw New Exception("You have two segments with same name")
                End If
            Next i

            ' Renames the list item and the sounding together, so the two stay aligned. With no
            ' selection, rb is -1; the indexing throws and the message is shown on the box.
            Me.BoringList.Items(rb) = Name
            Me.BoringList.SelectedIndex = rb
            NameTextBox.Text = Name
            _cptRecords(rb).Name = Name
        Catch ex As Exception
            ErrorProvider.SetError(a, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Runs before Validated. It rejects a name equal, ignoring case, to any other item, and skips
    ''' the selected item itself. Example: with CPT1 and CPT2 and CPT2 selected, "cpt1" cancels and
    ''' keeps focus, while "Cpt2" passes.
    ''' </summary>
    Private Sub TXTname_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles NameTextBox.Validating

        Dim ListCount As Integer = Me.BoringList.Items.Count
        Dim i As Integer
        Dim rb = Me.BoringList.SelectedIndex
        Dim ItemText As String
        Try
            Dim Name As String = a.Text

            For i = 1 To ListCount
                ItemText = CStr(Me.BoringList.Items(i - 1))
                If StrComp(Name.ToUpper, ItemText.ToUpper) = 0 And (rb = i - 1) = False Then
                    Throw New Exception(" the name already exists in the list box; change the name of your section")
                End If
            Next i

        Catch ex As Exception
            b.Cancel = True
            ErrorProvider.SetError(a, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Z_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles ZTextBox.Validated
        ErrorProvider.SetError(a, "")
        Dim Name As String = a.Text
        Dim rb = Me.BoringList.SelectedIndex
        ' The coordinate handlers store the raw text in the selected sounding by implicit
        ' conversion.
        _cptRecords(rb).CoordinateZ = a.Text
    End Sub
    Private Sub TXT_x_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles XTextBox.Validated
        ErrorProvider.SetError(a, "")
        Dim Name As String = a.Text
        Dim rb = Me.BoringList.SelectedIndex
        _cptRecords(rb).CoordinateX = a.Text
    End Sub
    Private Sub TXT_y_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles YTextBox.Validated
        ErrorProvider.SetError(a, "")
        Dim Name As String = a.Text
        Dim rb = Me.BoringList.SelectedIndex
        _cptRecords(rb).CoordinateY = a.Text
    End Sub
    Private Sub TXTWaterDepth_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles WaterDepthTextBox.Validated
        ErrorProvider.SetError(a, "")
        Dim Name As String = a.Text
        Dim rb = Me.BoringList.SelectedIndex
        ' The Validating handler has already cancelled non-numeric text, so CDbl gets a number
        ' here.
        _cptRecords(rb).WaterDepth = CDbl(a.Text)
    End Sub
    Private Sub TXTWaterDepth_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles WaterDepthTextBox.Validating
        Dim v As Double
        Try
            ' Checks in order: ValidateNumber, then CDbl, then a lower bound from
            ' NumericConstants.GetDouble(8). If CDbl fails, v stays 0 and the bound is still
            ' tested.
            UnitConversions.ValidateNumber(a)
            Try
                v = CDbl(a.Text)
            Catch ex As Exception
                b.Cancel = True
                ErrorProvider.SetError(a, ex.Message)
            End Try
            If v < NumericConstants.GetDouble(8) Then
                Throw New Exception("Water depth must be positive (above the mudline)")
            End If
        Catch ex As Exception
            b.Cancel = True
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXTtestDepth_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles TestDepthTextBox.Validated
        ErrorProvider.SetError(a, "")
        Dim Name As String = a.Text
        Dim rb = Me.BoringList.SelectedIndex
        _cptRecords(rb).Test_Depth = a.Text
    End Sub
End Class
