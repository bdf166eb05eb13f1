' Rebuilds a list of soil layers from XML nodes: a "No_Layers" node sets the shared LayerCount and
' pre-sizes the list, and each "Row" node is read into the next layer from its child nodes. Option
' Compare Text makes the node-name cases match regardless of letter case.
Option Compare Text

Partial Module EarthPressure
    Partial Public Class SoilLayer2

        Public Shared Sub ReadXMLarray(ByRef docNodelist As Xml.XmlNodeList, ByRef LyDATA As List(Of SoilLayer2))

            LyDATA.Clear()
            Dim index As Integer = -1
            For Each n2In As Xml.XmlNode In docNodelist
                Select Case n2In.LocalName
                    Case "No_Layers"
                        LayerCount = n2In.InnerText
                        ' Caps the count at the number of sibling nodes, so 50 layers with 6 nodes
                        ' gives 6.
                        If LayerCount > docNodelist.Count Then LayerCount = docNodelist.Count
                        RedimPreserve(LyDATA, LayerCount)
                    Case "Row"
                        index += 1
                        ' Slots created by RedimPreserve are replaced in order, and rows beyond
                        ' them are appended.
                        If index < LyDATA.Count Then
                            LyDATA(index) = New SoilLayer2(True)
                        Else
                            LyDATA.Add(New SoilLayer2(True))
                        End If
                        Call LyDATA(index).ReadFromXML(n2In.ChildNodes)

                End Select
            Next n2In

            ' Runs only after every row is read, so Ko defaults see complete layers.
            ResetKoForClaysIfZero(LyDATA)


        End Sub
        Public Shared Sub ReadXMLarrayFromGeo(ByRef docNodelist As Xml.XmlNodeList, ByRef LyDATA As List(Of SoilLayer2))

            LyDATA.Clear()

            Dim index As Integer = -1
            For Each n2In As Xml.XmlNode In docNodelist
                Select Case n2In.LocalName
                    Case "No_Layers"
                        LayerCount = n2In.InnerText
                        If LayerCount > docNodelist.Count Then LayerCount = docNodelist.Count
                        RedimPreserve(LyDATA, LayerCount)
                    Case "Row"
                        index += 1
                        LyDATA.Add(New SoilLayer2(True))
                        Call LyDATA.Item(index).ReadFromXML(n2In.ChildNodes)

                End Select
            Next n2In

        End Sub
    End Class

End Module
