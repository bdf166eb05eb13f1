Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Appends a Tension Strength line to lines, then returns the tension capacity stress,
        ''' section Fy times the code's Yield, as an Object that callers convert with CDbl. The
        ''' parts array is sized by GetInt(20) and filled at indices chosen by GetInt. String.Concat
        ''' joins the slots in index order and treats unfilled ones as empty.
        ''' </summary>
        Public Function Fu_Tens_AISC_360_10(ByRef section As SteelBeamXml.SteelBeamSection, ByRef lines As List(Of String), ByRef code As SteelCodes.SteelCode) As Object
            Dim parts(BinaryResources.GetInt(20) - 1) As String
            parts(BinaryResources.GetInt(1)) = "&Phi;<Sub>t</Sub> = "
            parts(BinaryResources.GetInt(0)) = CStr(Math.Round(code.Yield, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(3)) = " "
            parts(BinaryResources.GetInt(2)) = CStr(Math.Round(code.Yield, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(15)) = "P<Sub>n</Sub> = "
            parts(BinaryResources.GetInt(16)) = CStr(Math.Round(section.Fy, BinaryResources.GetInt(3)))
            parts(BinaryResources.GetInt(17)) = " x "
            parts(BinaryResources.GetInt(18)) = CStr(Math.Round(section.Fy * code.Yield, BinaryResources.GetInt(3)))
            parts(BinaryResources.GetInt(19)) = " kN"
            Dim text As String = String.Concat(parts)
            lines.Add("Tension Strength:" + text + "<br>")
            Return section.Fy * code.Yield
        End Function

    End Class

End Module
