' Dialog that estimates an effective flange width for a concrete section. The second constructor
' copies the chosen primary section into a private working section, shows the form modally, and
' afterwards copies it back and returns its FlangeWidth only if an estimate was run and OK was
' clicked. Radio buttons choose one of four beam layouts, each setting Beam_form and moving the
' span text boxes. Validating handlers parse the boxes into L1 and L2, and the Estimate button
' passes these to ShearDesign.DesignState.Calc_Beff and stores the result in the working section.
' The first constructor only localizes the form and registers its controls in an XML document.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class FRM_Estimate_Beff
    ''' <summary>
    ''' Set only by the OK button; combined with IsOK it decides whether the working section is
    ''' written back.
    ''' </summary>
    Public GetVals As Boolean = False
    Dim Beam_Type As Integer
    Public ValuesChanged As Boolean
    ''' <summary>
    ''' Working copy of the selected section; estimates change only this copy, so Cancel leaves the
    ''' primary section as it was.
    ''' </summary>
    Dim temp_Section As New SectionModule.ConcreteSection(0)
    Dim Beff_Value As Double
    ''' <summary>
    ''' Layout code passed to Calc_Beff: 0 middle beam, 1 edge beam, 2 cantilever, 3 edge span; it
    ''' stays 0 until a radio handler sets it.
    ''' </summary>
    Dim Beam_form As Integer
    Dim L1 As Double
    Dim L2 As Double
    ''' <summary>
    ''' True only after Estimate has run at least once.
    ''' </summary>
    Dim IsOK As Boolean = False

    'Constractor
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        'xDoc contains the XmlDOcument 
        'node is the XMLElement that will be the "father" of all collected data from the form itself.

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        ' Adds this form's controls under node in xDoc.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Btn OK and Cancel Translation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' TXT_Beff_Val receives the estimated width through ByRef, and keeps its incoming value when
    ''' the dialog ends without an accepted estimate.
    ''' </summary>
    Public Sub New(ByRef nW As Integer, ByRef selected_Section_index As Integer, ByRef TXT_Beff_Val As Double)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        Update_Form()
        'We copy the selected_Section to a temp one---- soos that we cancel an changes shoudl cancel
        SectionModule.CopySections(SectionModule.PrimarySections(selected_Section_index), Me.temp_Section)

        ' Blocks until OK or Cancel hides the form; the lines below then read the state those
        ' handlers and Estimate left behind.
        ShowDialog()
        ' Clicking OK without first pressing Estimate leaves IsOK False, so nothing is copied
        ' back.
        If (GetVals AndAlso IsOK) Then
            TXT_Beff_Val = Me.temp_Section.FlangeWidth
            SectionModule.CopySections(Me.temp_Section, SectionModule.PrimarySections(selected_Section_index))
        End If

    End Sub

    ''' <summary>
    ''' Resets to the middle-beam diagram; the boxes show 3 while L1 and L2 are 0, and the fields
    ''' take the box values only once each box's Validating handler has run.
    ''' </summary>
    Private Sub Update_Form()
        Me.SpanDiagram.Visible = True
        Me.BeamDiagram.Visible = False
        Me.EdgeDiagram.Visible = False
        Me.CantileverDiagram.Visible = False
        Me.ResultPanel.Visible = False

        If Not IsOK Then
            ResultBox.Text = "Enter values on the left.Use [Esc] to clean values."
        End If


        Me.L1TextBox.Left = 1532
        Me.L1TextBox.Top = 420
        Me.L2TextBox.Left = 65
        Me.L2TextBox.Top = 420
        Me.L1TextBox.Text = 3
        Me.L2TextBox.Text = 3
        Me.L1 = 0
        Me.L2 = 0


    End Sub


    'Middle Beam 
    Private Sub RBTN_Middle_Beam_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles MiddleBeamRadio.CheckedChanged
        ' CheckedChanged fires both for the radio being cleared and the one being set; the Checked
        ' test runs the layout only for the newly selected radio.
        If Me.MiddleBeamRadio.Checked = True Then

            Me.SpanDiagram.Visible = True
            Me.L1TextBox.Visible = True
            Me.L2TextBox.Visible = True


            Me.L2TextBox.Left = 65
            Me.L2TextBox.Top = 420
            Me.L1TextBox.Left = 1532
            Me.L1TextBox.Top = 420

            Me.BeamDiagram.Visible = False
            Me.EdgeDiagram.Visible = False
            Me.CantileverDiagram.Visible = False
            Me.Beam_form = 0
        End If
    End Sub

    'Edge Beam 
    Private Sub RBTN_Edge_Beam_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles EdgeBeamRadio.CheckedChanged
        If Me.EdgeBeamRadio.Checked = True Then

            Me.EdgeDiagram.Visible = True
            Me.L1TextBox.Visible = True
            Me.L1TextBox.Left = 329
            Me.L1TextBox.Top = 420

            ' Only one span box is shown here, but L2 keeps its last parsed value and is still
            ' passed to Calc_Beff.
            Me.L2TextBox.Visible = False
            Me.SpanDiagram.Visible = False
            Me.BeamDiagram.Visible = False
            Me.CantileverDiagram.Visible = False
            Me.Beam_form = 1
        End If
    End Sub

    'Cantilever Beam 
    Private Sub RBTN_Cantilever_Beam_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles CantileverRadio.CheckedChanged
        If Me.CantileverRadio.Checked = True Then

            Me.BeamDiagram.Visible = True
            Me.L1TextBox.Visible = True
            Me.L2TextBox.Visible = True

            Me.L1TextBox.Left = 886
            Me.L1TextBox.Top = 420
            Me.L2TextBox.Left = 2320
            Me.L2TextBox.Top = 420


            Me.EdgeDiagram.Visible = False
            Me.SpanDiagram.Visible = False
            Me.CantileverDiagram.Visible = False
            Me.Beam_form = 2
        End If
    End Sub

    'Edge Span
    Private Sub RBTN_Edge_Span_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles EdgeSpanRadio.CheckedChanged
        If Me.EdgeSpanRadio.Checked = True Then

            Me.L1TextBox.Visible = True
            Me.L2TextBox.Visible = True
            Me.CantileverDiagram.Visible = True
            Me.EdgeDiagram.Visible = False


            Me.L1TextBox.Left = 445
            Me.L1TextBox.Top = 420
            Me.L2TextBox.Left = 353
            Me.L2TextBox.Top = 420


            Me.BeamDiagram.Visible = False
            Me.SpanDiagram.Visible = False

            Me.Beam_form = 3
        End If
    End Sub

    ''' <summary>
    ''' Validates that a value entered is a Positive number grather than zero.
    ''' </summary>
    ''' <param name="a">The control to validate.</param>
    ''' <remarks></remarks>
    Private Sub ValidatePositiveNumber(ByVal a As Object)
        ' Checks run in order (empty, then non-numeric, then sign of the value as rounded by
        ' CLng), each throwing its own message.
        If (a.Text.Length = 0) Then
            Throw New System.Exception("This value must be a positive number greater than zero.")
        End If

        Dim isNum As Boolean = IsNumeric(CStr(a.Text))
        If (isNum = False) Then
            Throw New System.Exception("Non numeric.")
        End If
        If isNum AndAlso CLng(a.Text) < 0 Then
            Throw New System.Exception("Value must be grater than zero.")
        End If
    End Sub

    ''' <summary>
    ''' Validates that a value entered is a number.
    ''' </summary>
    ''' <param name="a">The control to validate.</param>
    ''' <remarks></remarks>
    Private Sub ValidateNumber(ByVal a As Object)
        ' An empty box is turned into "0" and accepted, so a cleared box means a span of zero.
        If (a.Text.Length = 0) Then
            a.Text = "0"
            Return
        End If

        If (IsNumeric(CStr(a.Text)) = False) Then
            Throw New System.Exception("This value must be a number.")
        End If
    End Sub

    Private Sub TXT_L1_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles L1TextBox.Validated
        ' Runs only after Validating succeeds, clearing any error shown earlier.
        Me.InputErrors.SetError(DirectCast(a, Control), "")
    End Sub

    Private Sub TXT_L1_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles L1TextBox.Validating
        Try
            ValidateNumber(a)
            Dim entered As Double = CDbl(a.Text)
            Dim L1Value As Double = CDbl(L1TextBox.Text)
            Me.L1 = L1Value
        Catch ex As System.Exception
            ' Cancelling keeps focus in the box and leaves L1 unchanged until a valid number is
            ' entered.
            b.Cancel = True
            Me.InputErrors.SetError(DirectCast(a, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_L2_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles L2TextBox.Validated
        Me.InputErrors.SetError(DirectCast(a, Control), "")
    End Sub

    Private Sub TXT_Bw_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles L2TextBox.Validating
        Try
            ValidateNumber(a)
            Dim entered As Double = CDbl(a.Text)
            Dim L2Value As Double = CDbl(Me.L2TextBox.Text)
            ' Same handling as L1: an invalid entry keeps focus and leaves L2 at its previous
            ' value.
            Me.L2 = L2Value
        Catch ex As System.Exception
            b.Cancel = True
            Me.InputErrors.SetError(DirectCast(a, Control), ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles OkButton.Click
        GetVals = True
        ' Hiding ends ShowDialog while keeping the form and temp_Section alive for the constructor
        ' to read.
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal a As Object, ByVal b As EventArgs) Handles CancelButton.Click
        ' GetVals stays False, so the constructor discards the working section.
        Me.Hide()
    End Sub


    Private Sub BTN_Estimate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles EstimateButton.Click
        Me.ResultPanel.Visible = True
        Dim report As String
        Dim L3 As Double
        Dim h As Double
        Dim Bfl As Double
        Dim Bfr As Double
        Dim Lw As Double
        Dim Bwr As Double
        Dim Bwl As Double

        ' Beff_Value and report are read after this call as its results; the other locals are
        ' passed only to satisfy the argument list.
        ShearDesign.DesignState.Calc_Beff(Me.temp_Section, Me.L1, Me.L2, Bfl, Bfr, Lw, Beff_Value, Bwl, Bwr, L3, h, 0, Me.Beam_form, report)
        ' Storing the width in the working section is what the constructor later returns and
        ' copies back.
        Me.temp_Section.FlangeWidth = Beff_Value
        ResultBox.Text = report
        ' Allows OK to accept the result; later estimates overwrite FlangeWidth again.
        IsOK = True

    End Sub


End Class
