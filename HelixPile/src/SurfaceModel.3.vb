Imports System.Xml

Partial Module SurfaceModel
    Partial Public Class Surface3D
        ''' <summary>
        ''' Writes one wrapper element named GENNAME, tagged ListType = Surface3D, holding one
        ''' SURFACE3D element per surface. The ID attribute is the running index 0, 1, 2 and so on,
        ''' converted to text, and ReadXMLlist reads this layout back.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef WR As XmlWriter, ByRef GENNAME As String, ByRef List As List(Of Surface3D))
            WR.WriteStartElement(GENNAME)
            WR.WriteAttributeString("ListType", "Surface3D")

            Dim i As Integer = -1
            For Each l In List
                i = i + 1
                l.WriteToXML(WR, "SURFACE3D", i)
            Next

            WR.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Clears List first, then rebuilds it from the SURFACE3D children in document order. Other
        ''' element names are skipped and the ID attributes are not read, so order alone gives each
        ''' surface its position in the list.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodelist As XmlNodeList, ByRef List As List(Of Surface3D))

            List.Clear()
            For Each node As XmlNode In nodelist

                Select Case node.LocalName
                    Case "SURFACE3D"
                        Dim S3d As New Surface3D
                        S3d.ReadXML(node.ChildNodes)
                        List.Add(S3d)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Writes each field as a child element whose value is converted to text. The tag names,
        ''' such as iPER for PerimeterIndex and Color for MyColor, are the ones ReadXML matches on,
        ''' so renaming one means changing it in both methods.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)

            wn.WriteElementString("Name", Name)
            wn.WriteElementString("UsePerimeter", UsePerimeter)
            wn.WriteElementString("iPER", PerimeterIndex)
            wn.WriteElementString("PerimeterTag", PerimeterTag)
            wn.WriteElementString("ForceZ", ForceZ)
            wn.WriteElementString("ForceZfix", ForceZfix)
            wn.WriteElementString("ForceZvar", ForceZvar)
            wn.WriteElementString("ForceZper", ForceZper)
            XmlStore.WriteIntegerArrayToXML(wn, "NFIX", NFIX, "item")
            XmlStore.WriteIntegerArrayToXML(wn, "NVAR", NVAR, "item")
            wn.WriteElementString("Z", Z)
            wn.WriteElementString("Zper", Zper)
            wn.WriteElementString("Zfix", Zfix)
            wn.WriteElementString("Zvar", Zvar)
            wn.WriteElementString("Type", Type)
            ' The colour is stored as its ARGB integer, which ReadXML turns back into a colour
            ' with Color.FromArgb.
            wn.WriteElementString("Color", MyColor.ToArgb)
            XmlStore.WriteBooleanArrayToXM(wn, "Active", IsActive, "item")


            XmlStore.WriteDoubleArrayToXM(wn, "Zuser", Zuser, "item")
            wn.WriteElementString("UserZ", UserZ)
            wn.WriteElementString("UseWallOffset", UseWallOffset)
            wn.WriteElementString("WP_Index", WP_Index)
            wn.WriteElementString("ExcavationType", ExcavationType)
            WriteNode3ToXML(wn, RefNode, "RefNode", "NODETYPE")
            WriteNode3ToXML(wn, RefNodeSurvey, "RefNodeSurvey", "NODETYPE")
            wn.WriteElementString("RefAngle", RefAngle)
            ' PointList, StageTopoList and DTMlite are written only when their objects exist. When
            ' an element is absent, ReadXML leaves that field as it was.
            If TopoPoints IsNot Nothing Then
                wn.WriteElementString("PointList", HelixPile.DxLinkTopoPointWrapper.ExportToXmlString(TopoPoints, True))
            End If
            If StageTopo IsNot Nothing Then
                StageTopo2.WriteXMLlist(wn, "StageTopoList", StageTopo)
            End If


            If DtmLite IsNot Nothing Then
                wn.WriteElementString("DTMlite", DeepExLink.Utilities.XML.ExportToXMLstring(DtmLite, True))
            End If

            wn.WriteElementString("AdjustDueToExcavations", AdjustDueToExcavations)

            wn.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Reads the child elements in any order, matching each by its local name. Unknown names
        ''' are ignored and a missing element leaves its field unchanged. Text is converted
        ''' implicitly to each field's type, so a malformed number raises an exception during
        ''' loading.
        ''' </summary>
        Public Sub ReadXML(ByRef nodelist As XmlNodeList)
            Dim VAL As String
            ' Records whether the file carried AdjustDueToExcavations, so that a default can be
            ' chosen after the loop.
            Dim AdjustExcavationRead As Boolean = False
            For Each node As XmlNode In nodelist
                VAL = node.LocalName
                Select Case VAL
                    Case "Name"
                        Name = node.InnerText
                    Case "UsePerimeter"
                        UsePerimeter = node.InnerText
                    Case "iPER"
                        PerimeterIndex = node.InnerText
                    Case "PerimeterTag"
                        PerimeterTag = node.InnerText
                    Case "ForceZ"
                        ForceZ = node.InnerText
                    Case "ForceZfix"
                        ForceZfix = node.InnerText
                    Case "ForceZvar"
                        ForceZvar = node.InnerText
                    Case "ForceZper"
                        ForceZper = node.InnerText
                    Case "NFIX"
                        XmlStore.ReadIntegerArrayFromXML(node, NFIX)
                    Case "NVAR"
                        XmlStore.ReadIntegerArrayFromXML(node, NVAR)
                    Case "Z"
                        Z = node.InnerText
                    Case "Zper"
                        Zper = node.InnerText
                    Case "Zfix"
                        Zfix = node.InnerText
                    Case "Zvar"
                        Zvar = node.InnerText
                    Case "Type"
                        Type = node.InnerText
                    Case "ExcavationType"
                        ExcavationType = node.InnerText
                    Case "Color"
                        MyColor = Drawing.Color.FromArgb(node.InnerText)
                    Case "Active"
                        XmlStore.ReadBooleanArrayFromXML(node, IsActive)
                    Case "Zuser"
                        XmlStore.ReadDoubleArrayFromXML(node, Zuser)
                    Case "UserZ"
                        UserZ = node.InnerText
                    Case "UseWallOffset"
                        UseWallOffset = node.InnerText
                    Case "WP_Index"
                        WP_Index = node.InnerText
                    Case "RefNode"
                        ReadNodeFromXML(node, RefNode)
                    Case "RefNodeSurvey"
                        ReadNodeFromXML(node, RefNodeSurvey)
                    Case "RefAngle"
                        RefAngle = node.InnerText
                    Case "PointList"
                        TopoPoints = HelixPile.DxLinkTopoPointWrapper.ImportFromXml(node.InnerText)
                    Case "StageTopoList"
                        Dim ch As XmlNodeList = node.ChildNodes
                        StageTopo2.ReadXMLlist(ch, StageTopo)
                    Case "DTMlite"
                        DtmLite = DeepExLink.Utilities.XML.ImportFromXMLString(Of ObbeNiaMark2.Dtm.sDtmLite)(node.InnerText)
                    Case "AdjustDueToExcavations"
                        AdjustExcavationRead = True
                        AdjustDueToExcavations = node.InnerText

                End Select
            Next
            ' A file without the element gets a default based on the surface Type: Type 1 gives
            ' False and any other Type gives True. This runs after the loop, so Type has already
            ' been read wherever it appears in the file.
            If AdjustExcavationRead = False Then
                If Me.Type = 1 Then
                    AdjustDueToExcavations = (False)

                Else
                    AdjustDueToExcavations = (True)

                End If

            End If

            ' Done after the loop so that both PointList and DTMlite have been seen. A surface
            ' with more than three topo points and no stored DTM gets one built by
            ' SetSurfaceDTMwithoutGrid; three points or fewer build nothing.
            If TopoPoints IsNot Nothing Then
                If TopoPoints.Points.Count > 3 AndAlso DtmLite Is Nothing Then
                    SetSurfaceDTMwithoutGrid()

                End If
            End If

        End Sub


    End Class

End Module
