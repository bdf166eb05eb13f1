' Serializes a Footing to XML: WriteXML emits one element holding its geometry, analysis-mode
' settings and material indices, then per-stage load arrays, then nested collections (piles, load
' groups, slab springs, user perimeter, area and linear loads, reinforcement options, slab
' strips), each written by the item's own writer, and finally the side-wall settings. Tag names
' and nesting mirror what ReadXML in the other partial of this class matches, so a tag renamed
' here must be renamed there too.
Partial Module MOD_Footings
    Partial Public Class Footing
        'PARAMETRIC VARIABLES DETERMINING FOOTING SIZE AND POSITION
        'FOOTING LOADS :
        'OR SPRINGS ARE MODELED BETWEEN THE PILE NODE AND ITS TRIBUTERTY AREA CENTROID AS UNCONNECTED SPRINGS
        'FOLLOWING INDEX IS WITH RESPECT TO SECTIONDB OF SIMPLEBEAMDesign:

#Region "I/O"
        ''' <summary>
        ''' GENNAME sets the outer element's name, so the same footing can be written under another
        ''' tag. The element opened here stays open until the final WriteEndElement, and every other
        ''' write is nested inside it.
        ''' </summary>
        Public Sub WriteXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "Footing")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)

            w.WriteElementString("By", By)
            w.WriteElementString("Bx", Bx)
            w.WriteElementString("Dx", Dx)
            w.WriteElementString("Dy", Dy)
            w.WriteElementString("ElasticityEquation", ElasticityEquation)
            w.WriteElementString("L", L)
            w.WriteElementString("Shape", Shape)
            w.WriteElementString("T", T)
            w.WriteElementString("THETA", THETA)
            w.WriteElementString("X", x)
            w.WriteElementString("Y", y)
            w.WriteElementString("Z", z)
            w.WriteElementString("WallIndex", WallIndex)
            w.WriteElementString("PilesAreFixed", PilesAreFixed)
            ' The tag is "LoadingModel" although the field is LoadingMode; ReadXML matches on
            ' "LoadingModel", so the two must stay equal.
            w.WriteElementString("LoadingModel", LoadingMode)
            w.WriteElementString("LateralGroupMode", LateralGroupMode)
            w.WriteElementString("VerticalGroupMode", VerticalGroupMode)
            w.WriteElementString("TreatAsPileRaft", TreatAsPileRaft)
            w.WriteElementString("PileRaftPileMethod", PileRaftPileMethod)
            w.WriteElementString("PileRaftSoilSpringMethod", PileRaftSoilSpringMethod)
            w.WriteElementString("PileRaftLateralResMethod", PileRaftLateralResMethod)
            w.WriteElementString("RigidPerimeterConnection", RigidPerimeterConnection)
            w.WriteElementString("IgnorePileCapWeight", IgnorePileCapWeight)
            w.WriteElementString("ConcMatIndex", ConcMatIndex)
            w.WriteElementString("RebarMatIndex", RebarMatIndex)
            w.WriteElementString("Chamfer", chamfer)
            w.WriteElementString("r", r)
            w.WriteElementString("MaterialType", MaterialType)
            w.WriteElementString("SteelMatIndex", SteelMatIndex)

            ' Nstages holds the upper bound, not the count: three stages give Ns = 2. An empty
            ' IsActive array gives -1, and no StageData is written. ReadXML passes this value
            ' straight to RedimStages(…, False).
            Dim Ns As Integer = IsActive.GetUpperBound(0)
            w.WriteElementString("Nstages", Ns)
            If Ns >= 0 Then
                ' RedimStages is called with the IsActive bound before the loop reads Mx, Myy, Vx,
                ' Vy, P, Torsion and the flags at indices 0 to Ns.
                RedimStages(Ns, True)
                For i = 0 To Ns
                    w.WriteStartElement("StageData")
                    ' ReadXML ignores this ID and fills stages in document order, so StageData
                    ' elements must stay in index order.
                    w.WriteAttributeString("ID", i)
                    w.WriteElementString("IsActive", IsActive(i))
                    w.WriteElementString("AverageLoad", AverageLoad(i))
                    w.WriteElementString("Mx", Mx(i))
                    w.WriteElementString("My", Myy(i))
                    w.WriteElementString("Vx", Vx(i))
                    w.WriteElementString("Vy", Vy(i))
                    w.WriteElementString("P", P(i))
                    w.WriteElementString("Torsion", Torsion(i))
                    w.WriteElementString("TreatAsPointLoad", TreatAsPointLoad(i))
                    w.WriteEndElement()
                Next
            End If
            ' Container elements are written even when their lists are empty, so the reader always
            ' finds a matching section.
            w.WriteStartElement("FootingPiles")
            w.WriteAttributeString("Version", ModMain.MyVersion)
            If Piles.Count > 0 Then
                For i = 0 To Piles.Count - 1
                    Piles(i).WriteToXML(w)
                Next
            End If
            w.WriteEndElement()
            w.WriteStartElement("FootingLoadGroups")
            If MyLoads.Count > 0 Then
                For i = 0 To MyLoads.Count - 1
                    MyLoads(i).WriteToXML(w, i)
                Next
            End If
            w.WriteEndElement()
            w.WriteStartElement("RestrainSlabSprings")
            If RestrainSlabSprings.Count > 0 Then
                For i As Integer = 0 To RestrainSlabSprings.Count - 1
                    RestrainSlabSprings(i).WriteToXML(w, i)
                Next
            End If
            w.WriteEndElement()
            w.WriteStartElement("UserPerimeter")
            ' The perimeter's own writer is given "SurfaceLine" as the inner name because ReadXML
            ' looks for a SurfaceLine child inside UserPerimeter.
            UserPerimeter.WriteToXML(w, "UserPerimeter", "SurfaceLine")
            w.WriteEndElement()

            w.WriteStartElement("AreaLoads")
            If MyAreaLoads.Count > 0 Then
                For i As Integer = 0 To MyAreaLoads.Count - 1
                    MyAreaLoads(i).WriteToXml(w, i)
                Next
            End If
            w.WriteEndElement()

            w.WriteStartElement("LinearLoads")
            If MyLinearLoads.Count > 0 Then
                For i As Integer = 0 To MyLinearLoads.Count - 1
                    MyLinearLoads(i).WriteToXml(w, i)
                Next
            End If
            w.WriteEndElement()

            ' The spelling "PrefferedReinforcements" is the tag ReadXML matches; correcting it
            ' here alone would stop these options from loading.
            PreferredReinforcements.WriteToXML(w, "Opts", "PrefferedReinforcements")
            SlabStrip.WriteXMLlist(w, SlabStrips, "SlabStrips", "SlabStrips")
            w.WriteElementString("TreatAsSlab", TreatAsSlab)


            w.WriteElementString("UseSideWalls", UseSideWalls)
            w.WriteElementString("Hwalls", Hwalls)
            w.WriteElementString("Twalls", Twalls)

            ' Closes the GENNAME element opened at the start of the method.
            w.WriteEndElement()

        End Sub

#End Region
    End Class
End Module
