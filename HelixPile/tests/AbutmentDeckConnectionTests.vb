Namespace HelixPile.Tests
    ' The seat's fragility recorders as the abutment deck connection writes them to file number 1:
    ' each line names one top node by its id.
    Public Class AbutmentDeckConnectionTests
        Private Shared Function Connection() As Global.HelixPile.AbutmentDeckConnection
            Dim c As New Global.HelixPile.AbutmentDeckConnection
            c.BottomNodes.Add(New Global.HelixPile.NodeLORNETIA(777, 0, 0, 0))
            c.TopNodes.Add(New Global.HelixPile.NodeLORNETIA(444, 0, 0, 1))
            Return c
        End Function

        Private Shared Function Written(export As Action(Of Global.HelixPile.AbutmentDeckConnection)) As String
            Dim path = System.IO.Path.GetTempFileName()
            Dim file As New Global.HelixPile.FileUtilities.LogFile(1) With {.FilePath = path}
            file.StartFile()
            Try
                export(Connection())
            Finally
                file.CloseFile()
            End Try
            Dim text = System.IO.File.ReadAllText(path)
            System.IO.File.Delete(path)
            Return text
        End Function

        <Fact>
        Public Sub FragilityRecordersNameTheTopNodeId()
            ' One bottom node (id 777) and one top node (id 444): the recorder line, the file opened
            ' and the file closed for analysis 3 each carry the top node's id 444.
            Assert.Contains("444", Written(Sub(c) c.exportFragility(3)))
            Assert.Contains("444", Written(Sub(c) c.exportFragilityFilesOpen(3, 1)))
            Assert.Contains("444", Written(Sub(c) c.exportFragilityFiles(3, 1)))
        End Sub
    End Class
End Namespace
