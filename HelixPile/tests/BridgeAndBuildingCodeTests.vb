Namespace HelixPile.Tests
    ' A deck span's displacement recorder as it is written to file number 1.
    Public Class BridgeAndBuildingCodeTests
        <Fact>
        Public Sub SpanDisplacementRecorderRecordsEveryNodeOfTheSpan()
            ' Span 2 with nodes 11, 12 and 13, analysis 3: a node recorder of nodes 11 to 13.
            Dim span As New Global.HelixPile.BridgeSpan(2, 0, 10)
            Dim nodeid As Integer = 11
            For i = 0 To 2
                span.addNodeStick(nodeid, 5 * i, 0, 0, 5 * i, 0)
            Next
            Dim path = System.IO.Path.GetTempFileName()
            Dim file As New Global.HelixPile.FileUtilities.LogFile(1) With {.FilePath = path}
            file.StartFile()
            Try
                span.exportDisplacementRecorders(3)
            Finally
                file.CloseFile()
            End Try
            Dim text = System.IO.File.ReadAllText(path)
            System.IO.File.Delete(path)
            Assert.StartsWith("recorder Node -file 3_2_Node_Disp.csv ", text)
            Assert.Contains(" -nodeRange 11 13 -dof 1 2 3 4 5 6 disp", text)
        End Sub
    End Class
End Namespace
