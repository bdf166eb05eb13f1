Namespace HelixPile.Tests
    ' Building columns and beams copied with their stage data, a building wall's line read back,
    ' and the city setters of a building damage cost profile.
    Public Class BuildingCopyAndCostTests
        <Fact>
        Public Sub CopiedColumnAndBeamKeepTheirStageData()
            ' A column with stage 1 top point 2 and bottom point 3, and a beam resting on a column
            ' in stage 1: their copies keep them.
            Dim c As New Global.HelixPile.BuildingModel.Column, c2 As New Global.HelixPile.BuildingModel.Column
            c.Redim_ForStages(1) : c.TopPoints(1) = 2 : c.BottomPoints(1) = 3
            c.Copy(c2)
            Dim b As New Global.HelixPile.BuildingModel.Beam2, b2 As New Global.HelixPile.BuildingModel.Beam2
            b.Redim_ForStages(1, 0) : b.IsSupportedOnCol(1) = True
            b.Copy(b2)
            Assert.Equal({2.0, 3.0}, {c2.TopPoints(1), c2.BottomPoints(1)})
            Assert.True(b2.IsSupportedOnCol(1))
        End Sub

        <Fact>
        Public Sub WallLineReadsItsColourBack()
            ' A red wall written by ToString (version 0, separator "|") reads back red.
            Dim w As New Global.HelixPile.BuildingModel.Wall2 With {.MyColor = System.Drawing.Color.Red}
            Dim line As String = "", r As New Global.HelixPile.BuildingModel.Wall2
            w.ToString(line, "|", 0)
            r.String_ToBuildingWall(line, 0, "|", 0)
            Assert.Equal(System.Drawing.Color.Red.ToArgb, r.MyColor.ToArgb)
        End Sub

        <Fact>
        Public Sub CitySettersNameAnUnnamedProfileAndKeepAGivenName()
            ' New York on an unnamed profile names it after the city; Paris on "Mine" keeps "Mine".
            Dim p As New Global.HelixPile.BuildingDamageCosts.CostProfile(""), q As New Global.HelixPile.BuildingDamageCosts.CostProfile("") With {.NAME = "Mine"}
            p.SetNYC() : q.SetParis()
            Assert.Equal({"New_York_City_Burland1995", "Mine"}, {p.NAME, q.NAME})
        End Sub
    End Class
End Namespace
