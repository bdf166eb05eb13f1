Imports System.ComponentModel
Imports System.Xml

Public Class FRM_Omega
    ''' <summary>
    ''' Set to True only by the OK button; the second constructor checks it after ShowDialog returns
    ''' to decide whether to write Omega back.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Working copy of one section, filled from Concrete before the dialog opens and copied back on
    ''' OK.
    ''' </summary>
    Private Elem As New SectionModule.ConcreteSection(1)
    Private Concrete As New SectionXmlHelper.ConcreteElement(1)
    Private Omega As Double
    Private L_n As Double, B As Double, H As Double, D_H As Double


    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
    ''' <summary>
    ''' Builds the controls only to add them to the XML node for localization, without showing the
    ''' dialog.
    ''' </summary>
    Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Stores the dimensions for the labels, copies the chosen element and section into local
    ''' copies, and shows the form modally. After ShowDialog returns, the result goes back through
    ''' the ByRef OmegaVal and the shared tables only if OK was pressed.
    ''' </summary>
    Sub New(ByRef nW As Integer, ByRef Sec_Ind As Integer, ByRef El_Ind As Integer, ByRef OmegaVal As Double,
        ByRef v As Double, ByRef mmy As Double, ByRef mmz As Double, ByRef D_H As Double)
        InitializeComponent()
        InitFormLocale()

        Me.L_n = v
        Me.B = mmy
        Me.H = mmz
        Me.D_H = D_H

        Update_CBX()


        Update_Form()

        ' Copies the shared element El_Ind into the local Concrete first, so that section Sec_Ind
        ' can then be taken from it into Elem.
        SectionXmlHelper.Copy_Concrete_Elements(SectionModule.BarSizesMetric(El_Ind), Concrete)
        SectionModule.CopySections(Concrete.ConcreteSections(Sec_Ind), Elem)

        Me.ShowDialog()

        If GetVals Then
            OmegaVal = Omega

            Elem.omega = Omega

            ' The local element group is copied back to the shared table first, and then Elem is
            ' copied into section Sec_Ind of the local Concrete.
            SectionXmlHelper.Copy_Concrete_Elements(Concrete, SectionModule.BarSizesMetric(El_Ind))
            SectionModule.CopySections(Elem, Concrete.ConcreteSections(Sec_Ind))
        End If
    End Sub
    Private Sub Update_CBX()
        CaseSelector.Items.Clear()

        ' The order here fixes the index used by CBX_Case_SelectedIndexChanged: index 0 shows
        ' CaseImage1, through index 5 for CaseImage6.
        CaseSelector.Items.Add("Round pipe")
        CaseSelector.Items.Add("Rectangular pipe")
        CaseSelector.Items.Add("I-beam section")
        CaseSelector.Items.Add("W-beam section")
        CaseSelector.Items.Add("Inverse U-shaped section")
        CaseSelector.Items.Add("U-shaped section")

    End Sub
    Private Sub Update_Form()

        CaseImage1.Visible = True

        CaseImage2.Visible = False
        CaseImage3.Visible = False
        CaseImage4.Visible = False
        CaseImage5.Visible = False
        CaseImage6.Visible = False

        ' Setting the index also raises SelectedIndexChanged, which sets the same image visibility
        ' again.
        CaseSelector.SelectedIndex = 0

        ' Each dimension is rounded to two decimals, so 3.14159 shows as 3.14. DepthHLabel shows
        ' D_H, while MomentZLabel shows H.
        DepthHLabel.Text = "H_s = " & Math.Round(D_H, 2)
        ShearVLabel.Text = "L_s = " & Math.Round(L_n, 2)
        MomentYLabel.Text = "B_s = " & Math.Round(B, 2)
        MomentZLabel.Text = "H_s = " & Math.Round(H, 2)
    End Sub
    Private Sub Get_Form()
        Omega = ValueTextBox.Text
    End Sub

    ''' <summary>
    ''' Hide ends the modal ShowDialog, so the constructor resumes and reads GetVals and Omega.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        GetVals = True
        ' Omega itself was already stored by the Validating handler; this call only re-checks the
        ' text.
        ValidatePositiveNumber(ValueTextBox)

        Me.Hide()
    End Sub

    Private Sub CBX_Case_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CaseSelector.SelectedIndexChanged
        Select Case CaseSelector.SelectedIndex
            Case 0
                CaseImage1.Visible = True
                CaseImage2.Visible = False
                CaseImage3.Visible = False
                CaseImage4.Visible = False
                CaseImage5.Visible = False
                CaseImage6.Visible = False

            Case 1
                CaseImage1.Visible = False
                CaseImage2.Visible = True
                CaseImage3.Visible = False
                CaseImage4.Visible = False
                CaseImage5.Visible = False
                CaseImage6.Visible = False

            Case 2
                CaseImage1.Visible = False
                CaseImage2.Visible = False
                CaseImage3.Visible = True
                CaseImage4.Visible = False
                CaseImage5.Visible = False
                CaseImage6.Visible = False

            Case 3
                CaseImage1.Visible = False
                CaseImage2.Visible = False
                CaseImage3.Visible = False
                CaseImage4.Visible = True
                CaseImage5.Visible = False
                CaseImage6.Visible = False

            Case 4
                CaseImage1.Visible = False
                CaseImage2.Visible = False
                CaseImage3.Visible = False
                CaseImage4.Visible = False
                CaseImage5.Visible = True
                CaseImage6.Visible = False

            Case 5
                CaseImage1.Visible = False
                CaseImage2.Visible = False
                CaseImage3.Visible = False
                CaseImage4.Visible = False
                CaseImage5.Visible = False
                CaseImage6.Visible = True

        End Select
    End Sub
    ''' <summary>
    ''' The parameter is untyped, so its members are resolved late. Text is compared as a number,
    ''' and any value under 1 is rejected, so "0.5" fails with the negative-number message.
    ''' </summary>
    Private Sub ValidatePositiveNumber(a)
        If (a.text = 0) = True Then Throw New Exception("Enter nonzero value")

        Dim IsNum As Boolean = IsNumeric(CType(a.text, String))

        If IsNum = False Then Throw New Exception("Incorrect Entry")

        If IsNum = True Then
            If a.Text < 1 Then Throw New Exception("Values cannot be negative numbers")
        End If
    End Sub
    Private Sub ValidateNumber(a)
        ' Zero is replaced with "1" rather than rejected; any other text only has to be numeric.
        If (a.text = 0) = True Then
            a.text = "1"
        Else
            Dim IsNum As Boolean = IsNumeric(CType(a.text, String))
            If IsNum = False Then Throw New Exception("Incorrect Entry")
        End If
    End Sub
    Private Sub TXT_omega_Validated(sender As Object, e As EventArgs) Handles ValueTextBox.Validated
        ' Clears the error icon once validation has passed.
        Me.InputErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_Omega_Validating(sender As Object, e As CancelEventArgs) Handles ValueTextBox.Validating
        Try
            ' If ValidateNumber throws, the line below does not run, so Omega keeps its previous
            ' value.
            ValidateNumber(sender)
            Omega = CDbl(CType(sender, TextBox).Text)
        Catch ex As Exception

            ' Cancelling keeps focus in the box until a valid entry is made, and the provider
            ' shows the exception message.
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
End Class
