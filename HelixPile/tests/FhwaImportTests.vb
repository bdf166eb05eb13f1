Namespace HelixPile.Tests
    ' The FHWA database import's connection helper (MOD_ImportFHWAdatabase.15.vb,
    ' UniversalDatabaseConnection) and the stage ranges of soil changes (SoilChangeFunctions.vb),
    ' called as the import and the stage editor call them.
    Public Class FhwaImportTests
        <Fact>
        Public Sub SqlServerCommandBindsThePositionalMarksByName()
            ' A connection string without a Provider keyword takes the SqlClient path, which does
            ' not accept "?" marks: they become @p0, @p1, ... with parameters of the same names.
            Dim db As New Global.HelixPile.MOD_ImportFHWAdatabase.UniversalDatabaseConnection("Server=localhost;Database=FHWA")
            Using conn As New System.Data.SqlClient.SqlConnection()
                Dim cmd = db.CreateCommand("SELECT a FROM t WHERE p = ? AND f = ?", conn)
                Dim p0 = db.CreateParameter("@ProjectKey", 7, cmd)
                Dim p1 = db.CreateParameter("@FoundationKey", 9, cmd)
                Assert.Equal("SELECT a FROM t WHERE p = @p0 AND f = @p1", cmd.CommandText)
                Assert.Equal("@p0", p0.ParameterName)
                Assert.Equal("@p1", p1.ParameterName)
            End Using
        End Sub

        Private Shared Function Change(nACT As Integer, nFIN As Integer) As Global.HelixPile.SoilChangeFunctions.SoilChange
            Return New Global.HelixPile.SoilChangeFunctions.SoilChange With {.Soil_Index = 1, .VAR = 2, .TYPE = 0, .nACT = nACT, .nFIN = nFIN}
        End Function

        <Fact>
        Public Sub EachSoilChangeEndsBeforeTheNextOneStarts()
            ' Changes on one soil and property from stages 2, 5 and 8 of 9 run 2-4, 5-7 and 8-10.
            Dim list As New List(Of Global.HelixPile.SoilChangeFunctions.SoilChange) From {Change(2, 0), Change(5, 0), Change(8, 0)}
            Global.HelixPile.SoilChangeFunctions.SoilChange.Set_SoilChange_nFIN(list, 9)
            Assert.Equal({4, 7, 10}, list.Select(Function(c) c.nFIN).ToArray())
        End Sub

        <Fact>
        Public Sub DeletingALaterStageKeepsTheEarlierChangesEnd()
            ' Changes 2-4 and 5-8; deleting stage 6 leaves 2-4 and 5-7.
            Dim list As New List(Of Global.HelixPile.SoilChangeFunctions.SoilChange) From {Change(2, 4), Change(5, 8)}
            Global.HelixPile.SoilChangeFunctions.SoilChange.Delete_Stage_ForSoilChange(list, 6)
            Assert.Equal({4, 7}, list.Select(Function(c) c.nFIN).ToArray())
        End Sub
    End Class
End Namespace
