' Computes an exponential value from the input, appends its rounded form to the HTML text and,
' when IsActive is set, adds two formula lines.
Option Explicit On
Option Strict On
Option Infer Off

Imports DevExpress.XtraReports.UI

Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator

        Public Function Return_a_column_calc(ByRef inputValue As Double, ByRef html As String, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            ' Exponential growth from 410: an input of 0 gives 410.
            Dim Ue As Double = 410 * Math.Exp(0.06736 * inputValue)

            html = html & " <p> "

            html = html & " Return " & Math.Round(Ue, 2) & " mm <br> "

            If IsActive Then

                formula.Formulas.Add("@" & ReportModule.SelectConfigTextByIndex(2882) & " M = " & ReportModule.SelectConfigTextByIndex(2883) & " mm <br>")
                formula.Formulas.Add("DCH = " & Math.Round(Ue, 2) & " mm <br>")

            End If

            ' The caller receives the unrounded value, while html and formula show it rounded to
            ' two decimals.
            Return Ue

        End Function

    End Class

End Module
