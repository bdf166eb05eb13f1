Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Appends a formatted line to SectStr, then returns the tension capacity stress, section
        ''' Fy times GetDouble(247), as an Object that callers convert with CDbl. The Header slots
        ''' are placed by GetInt lookups. String.Concat joins them in index order and treats any
        ''' slot left Nothing as empty.
        ''' </summary>
        Public Function Fu_Tens_LRFD_13(ByRef CurMat As SteelBeamXml.SteelBeamSection, ByRef SectStr As List(Of String)) As Object

            Dim Header() As String = New String(BinaryResources.GetInt(16) - 1) {}
            Header(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58317)
            Header(BinaryResources.GetInt(0)) = CStr(Math.Round(CurMat.Fy, BinaryResources.GetInt(3)))
            Header(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62243)
            Header(BinaryResources.GetInt(2)) = CStr(Math.Round(CurMat.Fy * BinaryResources.GetDouble(247), BinaryResources.GetInt(3)))
            Header(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61317)
            Dim HeaderText As String = String.Concat(Header)
            SectStr.Add(TextDecoder.Decode("", 61585) & HeaderText & TextDecoder.Decode("", 61449))

            Return CurMat.Fy * BinaryResources.GetDouble(247)

        End Function
    End Class
End Module
