Partial Module FootingModule


    Partial Public Class Footing


        ''' <summary>
        ''' WriteXML writes the footing as one element named uName, Footing by default, with a cID
        ''' attribute. Scalar settings come first as child elements, then stages, piles, point
        ''' loads, slab springs, the perimeter, area and linear loads, slab data, strips and wall
        ''' settings. Unlike FootingToString, the stage and collection loops start at index 1, so
        ''' index 0 of each is never written here.
        ''' </summary>
        Public Sub WriteXML(ByRef writer As System.Xml.XmlWriter, ByRef cID As String, Optional uName As String = "Footing")
            writer.WriteStartElement(uName)
            writer.WriteAttributeString("cID", cID)
            writer.WriteElementString("Name", Name)
            ' The Bx element carries BaseWidthY and By carries BaseWidthX. Any code reading this
            ' XML has to map them the same way.
            writer.WriteElementString("Bx", BaseWidthY)
            writer.WriteElementString("By", BaseWidthX)
            writer.WriteElementString("Dx", DepthX)
            writer.WriteElementString("Dy", DepthY)
            writer.WriteElementString("ElasticityEquation", ElasticityEquation)
            writer.WriteElementString("L", Length)
            writer.WriteElementString("Shape", Shape)
            writer.WriteElementString("T", Thickness)
            writer.WriteElementString("THETA", THETA)
            writer.WriteElementString("x", Me.CenterX)
            writer.WriteElementString("y", Me.CenterY)
            writer.WriteElementString("z", Me.BaseElevation)
            writer.WriteElementString("WallIndex", WallIndex)
            writer.WriteElementString("PilesAreFixed", PilesAreFixed)
            writer.WriteElementString("t", Me.LoadType)
            writer.WriteElementString("LateralGroupMode", LateralGroupMode)
            writer.WriteElementString("VerticalGroupMode", VerticalGroupMode)
            writer.WriteElementString("TreatAsPileRaft", TreatAsPileRaft)
            writer.WriteElementString("PileRaftPileMethod", PileRaftPileMethod)
            writer.WriteElementString("PileRaftSoilSpringMethod", PileRaftSoilSpringMethod)
            writer.WriteElementString("PileRaftLateralResMethod", PileRaftLateralResMethod)
            writer.WriteElementString("RigidPerimeterConnection", RigidPerimeterConnection)
            writer.WriteElementString("IgnorePileCapWeight", IgnorePileCapWeight)
            writer.WriteElementString("ConcMatIndex", ConcMatIndex)
            writer.WriteElementString("RebarMatIndex", RebarMatIndex)
            writer.WriteElementString("f", Eccentricity)
            writer.WriteElementString("r", Radius)
            writer.WriteElementString("MaterialType", MaterialType)
            writer.WriteElementString("SteelMatIndex", SteelMatIndex)
            ' NumStages holds the upper bound. With a bound of 0, no Stages elements are written
            ' at all.
            Dim m As Integer = IsActive.GetUpperBound(0)
            writer.WriteElementString("NumStages", m)
            ' RedimStages is called with m and True before the loop indexes Torsion(i) and the
            ' other stage arrays up to m.
            If m >= 1 Then RedimStages(m, True)
            For i As Integer = 1 To m
                writer.WriteStartElement("Stages")
                ' The cID attribute is the stage index, running from 1 to m.
                writer.WriteAttributeString("cID", i)
                writer.WriteElementString("IsActive", IsActive(i))
                writer.WriteElementString("AverageLoad", AverageLoad(i))
                writer.WriteElementString("Mx", MomentX(i))
                writer.WriteElementString("Myy", MomentY(i))
                writer.WriteElementString("Vx", ShearX(i))
                writer.WriteElementString("Vy", ShearY(i))
                writer.WriteElementString("P", Pressures(i))
                writer.WriteElementString("Torsion", Torsion(i))
                writer.WriteElementString("TreatAsPointLoad", TreatAsPointLoad(i))
                writer.WriteEndElement()
            Next
            ' The FootingPiles element is always written, and it is left empty when Piles holds
            ' one item or none. It uses a current_version attribute, whereas
            ' writeFootingPilesXMLString writes Version.
            writer.WriteStartElement("FootingPiles")
            writer.WriteAttributeString("current_version", UnitConversions.MyVersion)
            If Piles.Count > 1 Then
                For k As Integer = 1 To Piles.Count - 1
                    Piles(k).WriteToXML(writer)
                Next
            End If
            writer.WriteEndElement()
            writer.WriteStartElement("MyLoads")
            If MyLoads.Count > 1 Then
                For k As Integer = 1 To MyLoads.Count - 1
                    ' Each load receives its position k as its identifier. The same pattern is
                    ' used for springs, area loads and linear loads below.
                    MyLoads(k).WriteToXML(writer, k)
                Next
            End If
            writer.WriteEndElement()
            writer.WriteStartElement("RestrainSlabSprings")
            If RestrainSlabSprings.Count > 1 Then
                For k As Integer = 1 To RestrainSlabSprings.Count - 1
                    RestrainSlabSprings(k).WriteToXML(writer, k)
                Next
            End If
            writer.WriteEndElement()
            writer.WriteStartElement("UserPerimeter")
            ' The perimeter writes its own content inside a wrapper element of the same name, with
            ' element names supplied by TextDecoder.
            UserPerimeter.WriteToXML(writer, "UserPerimeter", TextDecoder.Decode("", 61507))
            writer.WriteEndElement()
            writer.WriteStartElement("MyAreaLoads")
            If MyAreaLoads.Count > 1 Then
                For k As Integer = 1 To MyAreaLoads.Count - 1
                    MyAreaLoads(k).WriteToXml(writer, k)
                Next
            End If
            writer.WriteEndElement()
            writer.WriteStartElement("MyLinearLoads")
            If MyLinearLoads.Count > 1 Then
                For k As Integer = 1 To MyLinearLoads.Count - 1
                    MyLinearLoads(k).WriteToXml(writer, k)
                Next
            End If
            writer.WriteEndElement()

            ' Slab design data and the strip list write their own elements, whose names come from
            ' TextDecoder.
            SlabDesignData.WriteToXML(writer, TextDecoder.Decode("", 59131), TextDecoder.Decode("", 58960))
            StripModel.SlabStrip.WriteXMLlist(writer, SlabStrips, TextDecoder.Decode("", 60382), TextDecoder.Decode("", 60382))
            writer.WriteElementString("TreatAsSlab", TreatAsSlab)
            writer.WriteElementString("UseSideWalls", UseSideWalls)
            writer.WriteElementString("Hwalls", Hwalls)
            writer.WriteElementString("Twalls", Twalls)
            ' This closes the uName element opened at the start, so every element opened in
            ' between must already be closed.
            writer.WriteEndElement()
        End Sub

    End Class


End Module
