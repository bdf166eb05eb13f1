' Restores and saves a Waler's data as XML. ReadXMLresults walks a flat list of result elements:
' named scalars and arrays go into Results, and each repeated RES element becomes one more entry
' of Results.RES. WriteHYDwaleLocationDataToXML and ReadHYDwaleLocationDataToXML are a matched
' pair over four child tags of a HydWaleInsertArgs, so any tag renamed in one must be renamed in
' the other. With Option Strict Off, text from InnerText is converted implicitly into each target
' field's type, and text that cannot convert raises an exception at that assignment.
Option Strict Off
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Xml

Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Only the direct children in XMLResults are examined, plus one level below each RES
        ''' element. Unrecognised tags are skipped silently. Matching uses LocalName, so namespace
        ''' prefixes are ignored, and it is case-sensitive because no Option Compare Text is set.
        ''' </summary>
        Public Sub ReadXMLresults(ByRef XMLResults As XmlNodeList)
            Dim index As Integer
            ' Clearing RES first means earlier results never survive a reload. If the list has no
            ' RES element, RES stays Nothing rather than becoming an empty array.
            Results.RES = Nothing
            ' Starts below zero so the first RES element lands at index 0.
            index = -1
            Dim ResultsNode As XmlNode
            Dim ResultNode As XmlNode
            For Each ResultsNode In XMLResults
                Select Case ResultsNode.LocalName
                    Case "DMAX"
                        ' Tag and target names differ here: DMAX fills CoordX, DYmax fills CoordY
                        ' and LocationDYmax fills SpanLength. Renaming either side silently breaks
                        ' the round trip.
                        XmlStore.ReadDoubleArrayFromXML(ResultsNode, Results.CoordX)
                    Case "DYmax"
                        XmlStore.ReadDoubleArrayFromXML(ResultsNode, Results.CoordY)
                    Case "LocationDYmax"
                        XmlStore.ReadDoubleArrayFromXML(ResultsNode, Results.SpanLength)

                    Case "iSTRmax"
                        ' A repeated scalar tag simply overwrites, so the last occurrence wins.
                        Results.iSTRmax = ResultsNode.InnerText
                    Case "MMax"
                        Results.MMax = ResultsNode.InnerText
                    Case "Pmax"
                        Results.Pmax = ResultsNode.InnerText
                    Case "QLmax"
                        Results.QLmax = ResultsNode.InnerText
                    Case "StressCheckMax"
                        Results.StressCheckMax = ResultsNode.InnerText
                    Case "StressCheckMaxM"
                        Results.StressCheckMaxM = ResultsNode.InnerText
                    Case "StressCheckMaxV"
                        Results.StressCheckMaxV = ResultsNode.InnerText
                    Case "Vmax"
                        Results.Vmax = ResultsNode.InnerText
                    Case "Wmax"
                        Results.Wmax = ResultsNode.InnerText
                    Case "RES"

                        ' Each RES element grows the array by one and keeps earlier entries. Three
                        ' RES elements give indices 0, 1 and 2, with RES(2) filled from the third.
                        index = index + 1
                        ReDim Preserve Results.RES(index)

                        ' Fields of RES(index) that have no matching child keep whatever value the
                        ' freshly added entry had.
                        For Each ResultNode In ResultsNode.ChildNodes
                            Select Case ResultNode.LocalName
                                ' These inner tags belong only to the current RES entry. DYmax
                                ' here is unrelated to the top-level DYmax, which fills CoordY.
                                ' Mmax here and MMax at the top level are distinct tags because
                                ' matching is case-sensitive.
                                Case "DYmax"
                                    Results.RES(index).DYmax = ResultNode.InnerText
                                Case "ImaxDY"
                                    Results.RES(index).ImaxDY = ResultNode.InnerText
                                Case "ImaxM"
                                    Results.RES(index).ImaxM = ResultNode.InnerText
                                Case "ImaxV"
                                    Results.RES(index).ImaxV = ResultNode.InnerText
                                Case "iSTRmaxM"
                                    Results.RES(index).iSTRmaxM = ResultNode.InnerText
                                Case "iSTRmaxV"
                                    Results.RES(index).iSTRmaxV = ResultNode.InnerText
                                Case "Mmax"
                                    Results.RES(index).Mmax = ResultNode.InnerText
                                Case "Vmax"
                                    Results.RES(index).Vmax = ResultNode.InnerText
                                Case "StressCheckMax"
                                    Results.RES(index).StressCheckMax = ResultNode.InnerText
                                Case "StressCheckMaxM"
                                    Results.RES(index).StressCheckMaxM = ResultNode.InnerText
                                Case "StressCheckMaxV"
                                    Results.RES(index).StressCheckMaxV = ResultNode.InnerText
                                Case "QLmax"
                                    Results.RES(index).QLmax = ResultNode.InnerText

                                Case "DYI"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).DYI)
                                Case "DYJ"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).DYJ)
                                Case "FS"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).FS)
                                Case "Lub"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).Lub)
                                Case "Lux"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).Lux)
                                Case "Luy"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).Luy)
                                Case "MI"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).MI)
                                Case "MJ"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).MJ)
                                Case "McapL"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).McapL)
                                Case "McapR"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).McapR)
                                Case "VcapL"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).VcapL)
                                Case "VcapR"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).VcapR)
                                Case "PI"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).PI)
                                Case "PJ"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).PJ)
                                Case "VI"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).VI)
                                Case "VJ"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).VJ)
                                Case "QL"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).QL)
                                ' The lowercase tags wi and wj feed WeightI and WeightJ, so
                                ' writers must emit them in that exact case.
                                Case "wi"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).WeightI)

                                Case "wj"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).WeightJ)
                                Case "StressCheck"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).StressCheck)
                                Case "StressCheckV"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).StressCheckV)
                                Case "StressCheckM"
                                    XmlStore.ReadDoubleArrayFromXML(ResultNode, Results.RES(index).StressCheckM)
                                Case "MyXML"
                                    ' MyXML is handed over as its whole child list rather than the
                                    ' node itself, so FractionBuilder parses the nested structure
                                    ' on its own.
                                    FormulaFormatting.FractionBuilder.ReadXMLArray(ResultNode.ChildNodes, Results.RES(index).MyXML)

                            End Select
                        Next
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The container element takes its name from the EsQInwales parameter and carries walID as
        ''' an ID attribute. Inside it, four child elements are written under fixed names that
        ''' differ from the property names, and these must match the Case labels in
        ''' ReadHYDwaleLocationDataToXML.
        ''' </summary>
        Public Sub WriteHYDwaleLocationDataToXML(ByRef myWriter As XmlWriter, ByRef EsQInwales As String, ByRef walID As String, ByRef wData As HydWaleInsertArgs)
            myWriter.WriteStartElement(EsQInwales)
            myWriter.WriteAttributeString("ID", walID)

            ' ApplyAbsCos is stored as LeftSuppSpan and ResolveAxes as RightSuppSpan, each
            ' converted to a string implicitly.
            myWriter.WriteElementString("LeftSuppSpan", wData.ApplyAbsCos)
            myWriter.WriteElementString("RightSuppSpan", wData.ResolveAxes)

            ' This literal EsQInwales child holds Threshold and is separate from the container
            ' element, whose name comes from the parameter of the same name.
            myWriter.WriteElementString("EsQInwales", wData.Threshold)
            myWriter.WriteElementString("Xi", wData.Factor)

            ' Closes the container opened by WriteStartElement, keeping the writer's nesting
            ' balanced for the caller's next element.
            myWriter.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Matches against the four child names written above, so the list must be that element's
        ''' children. The ID attribute is not among child nodes and is not read here. Properties
        ''' with no matching tag keep their existing values in wData.
        ''' </summary>
        Public Sub ReadHYDwaleLocationDataToXML(ByRef XMLNodes As XmlNodeList, ByRef wData As HydWaleInsertArgs)
            Dim ResultsNode As XmlNode

            For Each ResultsNode In XMLNodes
                Select Case ResultsNode.LocalName
                    Case "LeftSuppSpan"
                        wData.ApplyAbsCos = ResultsNode.InnerText
                    Case "RightSuppSpan"
                        wData.ResolveAxes = ResultsNode.InnerText

                    Case "EsQInwales"
                        wData.Threshold = ResultsNode.InnerText
                    Case "Xi"
                        wData.Factor = ResultsNode.InnerText
                End Select
            Next

            Exit Sub
        End Sub

    End Class
End Module
