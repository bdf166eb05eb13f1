Namespace HelixPile.Tests
    ' A first wale support added to an empty list, a wale beam copied with its results, and a
    ' wale load list read back from the XML its own writer makes.
    Public Class WaleDesignTests
        <Fact>
        Public Sub FirstWaleSupportIsAddedToAnEmptyList()
            ' An empty list gets one support, named "LEVEL 0".
            Dim supports As New List(Of Global.HelixPile.BeamDesignHelpers.WalerSupport)
            Global.HelixPile.BeamDesignHelpers.WalerSupport.AddWaleSupport(supports)
            Assert.Equal({"LEVEL 0"}, supports.Select(Function(s) s.Name).ToArray())
        End Sub

        <Fact>
        Public Sub CopyWithResultsKeepsPressureAndBearing()
            ' One stage with pressure 5 and bearing 7: the copy holds 5 and 7.
            Dim a As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            a.ResetResults(0)
            a.Pressure(0) = 5 : a.Bearing(0) = 7
            Dim b As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            a.copy(a, b, True)
            Assert.Equal({5.0, 7.0}, {b.Pressure(0), b.Bearing(0)})
        End Sub

        <Fact>
        Public Sub LoadListReadsBackWhatItsWriterWrote()
            ' Load "L1" at x = 2 with user force 3, active in stage 1 with force 4, comes back as it was.
            Dim a As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            a.Name = "L1" : a.PositionX = 2 : a.Nuser = 3
            a.IsActive = {False, True} : a.AxialForce = {0.0, 4.0}
            Dim text As New IO.StringWriter
            Using w = Xml.XmlWriter.Create(text)
                Global.HelixPile.BeamDesignHelpers.LoadRecord.WriteToList(w, New List(Of Global.HelixPile.BeamDesignHelpers.LoadRecord) From {a}, "Loads")
            End Using
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(text.ToString())
            Dim read As New List(Of Global.HelixPile.BeamDesignHelpers.LoadRecord)
            Global.HelixPile.BeamDesignHelpers.LoadRecord.ReadXMLList(doc.DocumentElement.ChildNodes, read)
            Dim b = read(0)
            Assert.Equal({"L1", "2", "3", "False", "True", "4"}, {b.Name, CStr(b.PositionX), CStr(b.Nuser), CStr(b.IsActive(0)), CStr(b.IsActive(1)), CStr(b.AxialForce(1))})
        End Sub
    End Class
End Namespace
