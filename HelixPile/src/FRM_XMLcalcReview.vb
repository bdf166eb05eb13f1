' Shows calculation formulas as an HTML report in the form's ReportBrowser control. Each
' constructor builds the form and then calls one of the UpdateXMLcalcs overloads. Each overload
' clears the shared MathReport.MathSources list, fills it from a FractionBuilder through
' AddToListOfString, has MathReport produce the report, and then navigates the browser to the
' resulting file. The first two constructors then open the form modally; the third does not, and
' it writes the builder back to the caller's variable.
Imports System.Reflection

Public Class FRM_XMLcalcReview

    Public Sub New(DSindex As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' The report is built only for sections flagged as calculated, but the dialog opens either
        ' way, so an uncalculated section shows an empty browser.
        If CountryLookup.DesignSections(DSindex).IsCalculated Then
            UpdateXMLcalcs(CountryLookup.DesignSections(DSindex))
        End If

        ' ShowDialog blocks inside the constructor, so New does not return until OkButton hides
        ' the form.
        ShowDialog()

    End Sub

    Public Sub New(DSindex As Integer, ByRef MyXML As Object)

        ' This call is required by the designer.
        InitializeComponent()

        Me.UpdateXMLcalcs(MyXML)

        ShowDialog()

    End Sub

    Public Sub New(DSindex As Integer, ByRef MyXML As Object, ByRef MyDIR As String, ByRef MyFname As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' This conversion from Object happens at run time and throws InvalidCastException unless
        ' MyXML holds a FractionBuilder.
        Dim myMath1 As FormulaFormatting.FractionBuilder = MyXML
        UpdateXMLcalcs(myMath1, MyDIR, MyFname)
        MyXML = myMath1
    End Sub

    ''' <summary>
    ''' Hide, not Close, ends ShowDialog while keeping the form instance alive.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.Hide()
    End Sub

    Private Sub UpdateXMLcalcs(ByRef DS As SummaryTableBuilder.DesignSection)

        Try

            MathReport.MathSources.Clear()

            ' The report source is taken from the section at UnitConversions.SelectedLoadCase, its
            ' first anchor, and the MyXML entry at index 1.
            CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(0).MyRes.MyXML(1).AddToListOfString(MathReport.MathSources)

            MathReport.produceMathReport()

            ' The report file is located relative to the folder of the running assembly, not the
            ' working directory.
            Dim AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            AppPath = AppPath + "\XMLDATA\MathReportDoc.htm"
            Me.ReportBrowser.Navigate(AppPath)
        Catch ex As Exception
            ' Errors are reported in a message box and not rethrown, so the constructor still goes
            ' on to show the dialog.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Error")
        End Try


    End Sub

    Private Sub UpdateXMLcalcs(ByRef myMath1 As FormulaFormatting.FractionBuilder)

        Try

            MathReport.MathSources.Clear()

            myMath1.AddToListOfString(MathReport.MathSources)

            MathReport.produceMathReport()

            Dim AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            AppPath = AppPath + "\XMLDATA\MathReportDoc.htm"
            Me.ReportBrowser.Navigate(AppPath)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

    Private Sub UpdateXMLcalcs(ByRef myMath1 As FormulaFormatting.FractionBuilder, MyDIR As String, ByRef MyFname As String)

        Try

            MathReport.MathSources.Clear()

            myMath1.AddToListOfString(MathReport.MathSources)

            Dim imgfilelist1 As New List(Of System.Drawing.Image)

            MathReport.produceMathReport(myMath1.Formulas, imgfilelist1, MyDIR, MyFname)
            ' The two strings are joined with no separator, so MyDIR must already end with a path
            ' separator.
            Dim myURL1 As String = MyDIR + MyFname
            Me.ReportBrowser.Navigate(myURL1, newWindow:=True)

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

End Class
