Public Class FRM_Coordinates
    Public Structure DDpoint : Dim X As Double : Dim Y As Double : End Structure
    Public GetValues As Boolean
    Dim InPoint, RePoint As GraphDrawing2.DataPoint
    Dim Xmin, Xmax, Zmin, Zmax As Double
    Dim nSectionCur As Integer
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()                                                                                               'required by Windows Form Designer
        InitFormLocale()                                                                                                    'initialize form controls's text with selected language
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    Sub New(ByRef Xpp As Double, ByRef Ypp As Double, ByVal EnableX As Boolean, ByVal EnableZ As Boolean,
            Xmin As Double, Xmax As Double, Zmin As Double, Zmax As Double, ByVal nSectionCur1 As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1          ' allocate here section index to nSection because form is initialized first then called with this constructor.
        nSectionCur = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections, nSectionCur)
        Me.Xmin = Xmin
        Me.Xmax = Xmax
        Me.Zmin = Zmin
        Me.Zmax = Zmax
        InPoint.X = Math.Round(Xpp, NumericConstants.GetInt(2))
        InPoint.Y = Math.Round(Ypp, NumericConstants.GetInt(2))
        TXT_X.Text = InPoint.X
        TXT_Z.Text = InPoint.Y
        RePoint = InPoint
        TXT_X.Enabled = EnableX
        TXT_Z.Enabled = EnableZ
        lbl_X.Text = CountryLookup.GeneralInfo.pan
        lbl_Z.Text = CountryLookup.GeneralInfo.pan
        ShowDialog()
        If GetValues Then
            Xpp = RePoint.X : Ypp = RePoint.Y
            SummaryTableBuilder.ExamineAllLinks(nSectionCur, CountryLookup.DesignSections)
        End If
    End Sub

    Private Sub ValidateNumber(ByVal a)

        If a.SelectedText = vbTab Then
            a.text = phs(0)
            Exit Sub
        End If
        If Not IsNumeric(CStr(a.text)) Then
            Throw New Exception("invalid input")
        End If
    End Sub
    Private Sub TXT_X_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles TXT_X.Validated
        ErrorProvider1.SetError(CType(a, Control), "")                          ' if it passes the test, clear the error message (put at Validated event)
    End Sub
    Private Sub TXT_X_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating              ' validated event to validate user input
        Try
            ValidateNumber(a)
            Dim c As Double = a.Text
            If TXT_X.Enabled Then If c < Xmin Or c > Xmax Then Throw New Exception("Coordinates should be more Than " & Math.Round(Xmin, 3) & " and less than " & Math.Round(Xmax, 3))

        Catch ee As Exception                                                ' if there is an exception (user entered wrong input), showing error msg box
            b.Cancel = False                                                            ' ErrorProvider1 error message will show for this control and form will not validate
            ErrorProvider1.SetError(CType(a, Control), ee.Message)                      ' show error powermessage for exception
        End Try
    End Sub
    Private Sub TXT_Z_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles TXT_Z.Validated
        ErrorProvider1.SetError(CType(a, Control), "")                          ' if it passes the test, clear the error message (put at Validated event)
    End Sub
    Private Sub TXT_Z_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles TXT_Z.Validating               ' validated event to validate user input
        Try
            ValidateNumber(a)
            Dim c As Double = a.Text
            If TXT_Z.Enabled Then If c < Zmin Or c > Zmax Then Throw New Exception("Coordinates should be more Than " & Math.Round(Zmin, 3) & " and less than " & Math.Round(Zmax, 3))

        Catch ee As Exception                                                ' if there is an exception (user entered wrong input), showing error msg box
            b.Cancel = False                                                            ' ErrorProvider1 error message will show for this control and form will not validate
            ErrorProvider1.SetError(CType(a, Control), ee.Message)                      ' show error powermessage for exception
        End Try
    End Sub
    Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        GetValues = False
        RePoint.X = TXT_X.Text : RePoint.Y = TXT_Z.Text

        If UnitConversions.IsCalculated Then
            Dim My_MsgBoxResults4 As Integer
            If UnitConversions.StageCount = 0 Then
                My_MsgBoxResults4 = MsgBox("You are going to change a designed section!" & vbCrLf &
                                           "By this operation your design section will be lost." & vbCrLf &
                                           "If you make a change, a new barrette axis will be defined for this section" & vbCrLf &
                                           "Select ""Yes"" if you want to change the axis",
                   MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, UnitConversions.AppTitle & ":Change barrette axis coordinates")
            Else
                My_MsgBoxResults4 = MsgBox("You are going to change barrette points coordinates!" & vbCrLf &
                                           "If you make a change then total stations coordinates,link coordinates, input stratigraphic profile, inclinometer, position" & vbCrLf &
                                           "in calculations form and maybe other more information will be deleted." & vbCrLf &
                                           "Please be sure about this action!" & vbCrLf &
                                           "Select ""Yes"" if you want to change coordinates", MsgBoxStyle.YesNo,
                                            UnitConversions.AppTitle & ":Change barrette points coordinates")
            End If

            Select Case My_MsgBoxResults4
                Case MsgBoxResult.Yes
                    RePoint.X = TXT_X.Text : RePoint.Y = TXT_Z.Text
                    CountryLookup.DesignSections(nSectionCur).Stages(CountryLookup.DesignSections(nSectionCur).CurrentStage).IsCalculated = False : CountryLookup.DesignSections(nSectionCur).IsCalculated = False
                Case Else
                    RePoint.X = TXT_X.Text : RePoint.Y = TXT_Z.Text
            End Select
        End If

        GetValues = True : Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BTNCancel.Click
        Hide()
    End Sub
    Private Sub InitFormLocale()

        FormLocalizer.InitFormLocale(Me)

    End Sub
End Class
