' Saves and restores a design section's data as XML, and builds ground-surface arrays from a
' stage's left surface. The data covers layer lines, pore pressure lines, water, load groups,
' surcharges, helical piles, bridge, footings, stages, SPT/CPT/DCP records and load tests. Most
' writers open an element, add an "ID" attribute and a count element holding the upper bound
' (count minus one, or -1 when the collection is Nothing or empty), then pass each item with its
' index to that item's own XML writer. Readers walk the child nodes of that element, clear or
' re-dimension the target, and let each item parse its own node. Read order matters:
' ReadAllHelicalPilesFromXML rebuilds Supports, and both load-group readers index into Supports,
' so piles must be read first.
Imports DevExpress.XtraPrinting.Native.BrickExporters
Imports DeepEx
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.CodeParser

Partial Module MOD_DesignSection


    Partial Class DesignSection


#Region "WRITE AND READ ALL"

        ''' <summary>
        ''' A Nothing LayerLines is written as an empty set (-1). Each line is written under the tag
        ''' "SurfaceLine" with its index as ID, which is what ReadAllLayerLinesFromXML matches.
        ''' </summary>
        Sub WriteAllLayerLinesToXML(ByRef X As System.Xml.XmlWriter)
            Dim I As Integer
            If LayerLines Is Nothing Then
                I = -1
            Else
                I = LayerLines.Count - 1
            End If
            X.WriteStartElement("LayerLineData")
            X.WriteAttributeString("ID", "ALL")
            ' The stored value is the upper bound, not the count: three lines are written as 2.
            X.WriteElementString("LayerLinesNumber", I)
            If I >= 0 Then
                For i1 As Integer = 0 To LayerLines.Count - 1
                    LayerLines(i1).WriteToXML(X, i1, "SurfaceLine")
                Next i1
            End If
            X.WriteEndElement() '"LayerLineData"
        End Sub
        ''' <summary>
        ''' Clears LayerLines, so the list must already exist. Each "SurfaceLine" appends a new
        ''' SurfaceLine and then fills the item at the ID index. Because Add appends at position
        ''' Count, IDs must arrive as 0, 1, 2… in that order, as the writer emits them. Otherwise
        ''' the wrong line is filled or the index is out of range.
        ''' </summary>
        Sub ReadAllLayerLinesFromXML(ByRef XL As System.Xml.XmlNode)

            Dim UBoundLayerLines As Integer = -1
            Dim i1 As Integer

            LayerLines.Clear()

            For Each XN As System.Xml.XmlNode In XL.ChildNodes

                Select Case XN.LocalName
                    Case "LayerLinesNumber"
                        ' The count is converted from text but never used to size the list; the
                        ' list grows with each Add.
                        UBoundLayerLines = XN.InnerText
                    Case "SurfaceLine"
                        i1 = XN.Attributes("ID").InnerText
                        LayerLines.Add(New SurfaceLine)
                        LayerLines(i1).ReadFromXML(XN)
                End Select
            Next XN
        End Sub

        ''' <summary>
        ''' Uses the same layout as the layer-line writer. The count element is named
        ''' "PorePressureLineNumber", and ReadAllPorePressureLinesFromXML must match that name
        ''' exactly.
        ''' </summary>
        Sub WriteAllPorePressureLinesToXML(ByRef X As System.Xml.XmlWriter)

            Dim I As Integer

            If PorePressureLines Is Nothing Then
                I = -1
            Else
                I = PorePressureLines.Count - 1
            End If

            X.WriteStartElement("PorePressureLineData")
            X.WriteAttributeString("ID", "ALL")
            X.WriteElementString("PorePressureLineNumber", I)

            If I >= 0 Then
                For i1 As Integer = 0 To PorePressureLines.Count - 1
                    PorePressureLines(i1).WriteToXML(X, i1, "SurfaceLine")
                Next i1
            End If
            X.WriteEndElement() '"PorePressureLineData"

        End Sub
        ''' <summary>
        ''' Uses the same append-then-index scheme as ReadAllLayerLinesFromXML, so "SurfaceLine" IDs
        ''' must run 0, 1, 2… in document order.
        ''' </summary>
        Sub ReadAllPorePressureLinesFromXML(ByRef XL As System.Xml.XmlNode)

            Dim i1 As Integer
            Dim UBoundPorePressureLines As Integer = -1


            PorePressureLines.Clear()


            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "PorePressureLineNumber"
                        UBoundPorePressureLines = XN.InnerText

                    Case "SurfaceLine"
                        i1 = XN.Attributes("ID").InnerText
                        PorePressureLines.Add(New SurfaceLine)
                        PorePressureLines(i1).ReadFromXML(XN)
                End Select

            Next XN

        End Sub

        ''' <summary>
        ''' Delegates the whole water block to MODwater.WaterToXML under the tag "General", wrapped
        ''' in a "WaterData" element.
        ''' </summary>
        Sub WriteAllWaterToXML(ByRef x As System.Xml.XmlWriter)

            x.WriteStartElement("WaterData")
            x.WriteAttributeString("ID", "ALL")
            MODwater.WaterToXML(x, Water, "General")
            x.WriteEndElement() '"WaterData"
        End Sub
        ''' <summary>
        ''' Ignores the "Number" child. Each "Water" node is handed to MODwater.WaterFromXML
        ''' together with the target groundwater, section and options list, so the caller decides
        ''' where the data lands. Any other child is skipped.
        ''' </summary>
        Sub ReadAllWaterDataFromXML(ByRef XL As System.Xml.XmlNode, ByRef W As GroundWater, ByRef DS As DesignSection, ByRef WL As List(Of FlowBoundaryHelpers.AnalysisOptions))
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number" 'Is 3D
                        Dim UBound As Integer = XN.InnerText
                    Case "Water" 'AND If it is not a 3D object the ID=1
                        MODwater.WaterFromXML(XN, W, DS, WL)
                    Case Else
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes two sibling elements from the same Supports list: "MyLoads" holds each support's
        ''' load group with its index, and "MyLoadsTrap" holds each support's trap load group.
        ''' Unlike WriteAllHelicalPilesToXML, this does not test Supports for Nothing.
        ''' </summary>
        Sub WriteAllLoadGroupsToXML(ByRef x As System.Xml.XmlWriter)

            Dim UBound As Integer = Supports.Count - 1
            Dim i1 As Integer

            x.WriteStartElement("MyLoads")
            x.WriteAttributeString("ID", "ALL")
            x.WriteElementString("Number", UBound)
            If UBound >= 0 Then
                For i1 = 0 To UBound
                    Supports(i1).MyLoads.WriteToXML(x, i1)
                Next i1
            End If
            x.WriteEndElement() '"MyLoads"

            x.WriteStartElement("MyLoadsTrap")
            x.WriteElementString("Number", UBound)
            If UBound >= 0 Then
                For i1 = 0 To UBound
                    ' Every trap group is written with index 0, so its ID cannot place it on read;
                    ' readAllLoadGroupsTrapFromXML relies on element order instead.
                    Supports(i1).myLoadsTrap.WriteToXML(x, 0)
                Next i1
            End If
            x.WriteEndElement() '"MyLoadsTrap"

        End Sub
        ''' <summary>
        ''' Replaces the MyLoads of the support at each "LoadGroup" ID with a freshly read
        ''' LoadGroup. Nothing is cleared, so Supports must already hold an entry for every ID, and
        ''' supports with no matching element keep their current groups.
        ''' </summary>
        Sub ReadAllLoadGroupsFromXML(ByRef XL As System.Xml.XmlNode)
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number" 'Is 3D
                        Dim UBound As Integer = XN.InnerText
                    Case "LoadGroup" 'AND if it is not a 3D object the number is 1
                        Dim i1 As Integer = XN.Attributes("ID").InnerText
                        Supports(i1).MyLoads = New LoadGroup
                        Supports(i1).MyLoads.ReadFromXML(XN)
                    Case Else
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Starts a counter at -1 and steps it once per "LoadGroup", so the first element goes to
        ''' Supports(0), the second to Supports(1), and so on. Existing trap objects are filled in
        ''' place rather than replaced. More elements than supports raises an index error.
        ''' </summary>
        Sub readAllLoadGroupsTrapFromXML(ByRef XL As System.Xml.XmlNode)
            Dim i1 As Integer = -1
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "LoadGroup" 'AND if it is not a 3D object the number is 1
                        i1 = i1 + 1
                        Supports(i1).myLoadsTrap.ReadfromXML(XN)
                    Case Else
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Each surcharge is written with its list index as ID.
        ''' </summary>
        Sub WriteAllSurchargesToXML(ByRef x As System.Xml.XmlWriter)

            Dim UBound As Integer = Surcharges.Count - 1
            Dim i1 As Integer

            x.WriteStartElement("Surcharges")
            x.WriteAttributeString("ID", "ALL")
            x.WriteElementString("Number", UBound)
            If UBound >= 0 Then
                For i1 = 0 To UBound
                    Surcharges(i1).WriteToXML(x, i1)
                Next i1
            End If
            x.WriteEndElement() '"Surcharges"
        End Sub
        ''' <summary>
        ''' Reads despite its name: it clears Surcharges and appends one new Surcharge per
        ''' "Surcharge" element, in document order.
        ''' </summary>
        Sub ReadAllSurchargesToXML(ByRef XL As System.Xml.XmlNode)

            Dim UBound As Integer = -1

            Surcharges.Clear()

            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number" 'It is not necessary in the reading process
                        UBound = XN.InnerText
                    Case "Surcharge"
                        ' A surcharge's position in the list comes from document order, not from
                        ' this ID.
                        Dim id As Integer = XN.Attributes("ID").InnerText
                        Dim MySurcharge As New MOD_Surcharges.Surcharge
                        MySurcharge.ReadFromXML(XN)
                        Surcharges.Add(MySurcharge)
                    Case Else
                End Select
            Next XN
        End Sub


        ''' <summary>
        ''' The count element here is the lowercase "number", and ReadAllHelicalPilesFromXML matches
        ''' that exact spelling.
        ''' </summary>
        Sub WriteAllHelicalPilesToXML(ByRef x As System.Xml.XmlWriter)

            Dim UBound As Integer
            Dim i1 As Integer

            x.WriteStartElement("HelicalPiles")
            x.WriteAttributeString("ID", "ALL")
            If Supports Is Nothing Then
                UBound = -1
            Else
                UBound = Supports.Count - 1
            End If
            x.WriteElementString("number", UBound)
            If UBound >= 0 Then
                For i1 = 0 To UBound
                    Supports(i1).MyPile.WriteToXML(x, i1)
                Next i1
            End If
            x.WriteEndElement() '"HelicalPiles"
        End Sub
        ''' <summary>
        ''' The "number" element clears Supports, so it must come before any "HelicalPile", as the
        ''' writer emits it. Each pile element appends a new Pile and reads its MyPile. Supports is
        ''' rebuilt with fresh Pile objects here, so any load groups must be read after this.
        ''' </summary>
        Sub ReadAllHelicalPilesFromXML(ByRef xl As System.Xml.XmlNode)

            For Each XN As System.Xml.XmlNode In xl.ChildNodes
                Select Case XN.LocalName
                    Case "number"
                        Dim n As Integer
                        n = XN.InnerText
                        Supports.Clear()
                    Case "HelicalPile"
                        Supports.Add(New MOD_PileClass.Pile)
                        Dim i1 As Integer = Supports.Count - 1
                        Supports(i1).MyPile.ReadFromXML(XN)
                        ' Plate positions are regenerated right after reading, so they follow the
                        ' pile data just loaded.
                        Supports(i1).MyPile.GeneratePlatePositions(True)
                    Case Else
                End Select
            Next XN
        End Sub

        'BRIDGE DATA
        Sub WriteBridgeToXML(ByRef X As System.Xml.XmlWriter)

            X.WriteStartElement("BridgeData")
            X.WriteAttributeString("ID", 0) '   0 to be used by PPLATE SHEET PILE! (2018.01.22)
            BridgeAnalysis.WriteXML(X)
            X.WriteEndElement() '"BridgeData"
        End Sub

        ''' <summary>
        ''' Footings are written under the tag "Footing" with their list index.
        ''' </summary>
        Sub WriteAllFootingsToXML(ByRef X As System.Xml.XmlWriter)

            Dim UBound As Integer = Footings.Count - 1
            Dim i1 As Integer

            X.WriteStartElement("FootingData")
            X.WriteAttributeString("ID", "ALL")
            X.WriteElementString("Number", UBound)
            If UBound >= 0 Then
                For i1 = 0 To UBound
                    Footings(i1).WriteXML(X, i1, "Footing")
                Next i1
            End If
            X.WriteEndElement() '"FootingData"
        End Sub
        ''' <summary>
        ''' Clears Footings and appends one footing per "Footing" or "GENNAME" element, in document
        ''' order. The count element and the IDs are not used.
        ''' </summary>
        Sub ReadAllFootingsFromXML(ByRef XL As System.Xml.XmlNode)
            Footings.Clear()

            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Footing", "GENNAME" 'a footing object
                        Dim myFooting As New FootingModule.Footing(False)
                        myFooting.ReadXML(XN)
                        Footings.Add(myFooting)

                End Select
            Next XN
        End Sub

        ''' <summary>
        ''' Stages is an array, so GetUpperBound(0) needs it dimensioned. The upper bound goes into
        ''' both the ID attribute and "Number", and the loop writes UBound+1 stages (three stages
        ''' give 2).
        ''' </summary>
        Sub WriteAllStagesToXML(ByRef x As System.Xml.XmlWriter)

            Dim UBound As Integer = Stages.GetUpperBound(0)
            Dim I As Integer
            x.WriteStartElement("Stages")
            x.WriteAttributeString("ID", UBound)
            x.WriteElementString("Number", UBound)
            For I = 0 To UBound
                ModMain.StageToXML(x, Stages(I), I)
            Next I
            x.WriteEndElement() '"Stages"
        End Sub
        ''' <summary>
        ''' "Number" re-dimensions Stages and discards the old contents, so it must precede the
        ''' "Stage" elements, as the writer emits it. Each stage is then stored at its ID, which
        ''' must not exceed that bound. Slots with no matching element stay Nothing.
        ''' </summary>
        Sub ReadAllStagesFromXML(ByRef XL As System.Xml.XmlNode)
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number"
                        Dim UBound As Integer = XN.InnerText
                        ReDim Stages(UBound)
                    Case "Stage"
                        Dim ID As Integer = XN.Attributes("ID").InnerText
                        Stages(ID) = New StageListHelpers.StageSettings
                        ModMain.StageFromXML(XN, Stages(ID))
                End Select
            Next XN
        End Sub

        ''' <summary>
        ''' SPT records live in the shared Project3D object. The empty Then branch leaves UB at -1
        ''' when the list is Nothing, so an empty element with count -1 is written.
        ''' </summary>
        Sub WriteAllSPTrecordsToXML(ByRef x As System.Xml.XmlWriter)

            Dim UB As Integer = -1
            Dim i1 As Integer

            x.WriteStartElement("SPTrecords")
            If MOD_3D_Project.Project3D.SptRecords Is Nothing Then
            Else
                UB = MOD_3D_Project.Project3D.SptRecords.Count - 1
            End If
            x.WriteAttributeString("ID", UB)
            x.WriteElementString("Number", UB)

            If UB >= 0 Then
                For i1 = 0 To UB
                    MOD_3D_Project.Project3D.SptRecords(i1).WriteToXML(x, i1)
                Next i1
            End If

            x.WriteEndElement() '"SPTrecords"

        End Sub
        ''' <summary>
        ''' Unlike the SPT and DCP writers, this element gets no ID attribute; ReadAllCPTrecords
        ''' does not look for one.
        ''' </summary>
        Sub WriteAllCPTrecordsToXML(ByRef x As System.Xml.XmlWriter)

            Dim UB As Integer = -1
            Dim i1 As Integer

            x.WriteStartElement("CPTrecords")

            If MOD_3D_Project.Project3D.CptRecords Is Nothing Then
            Else
                UB = MOD_3D_Project.Project3D.CptRecords.Count - 1
            End If
            x.WriteElementString("Number", UB)


            If UB >= 0 Then
                For i1 = 0 To UB
                    MOD_3D_Project.Project3D.CptRecords(i1).WriteToXML(x, i1)
                Next i1
            End If

            x.WriteEndElement() '"CPTrecords"

        End Sub
        ''' <summary>
        ''' Follows the same pattern as the SPT writer, using the "DCP_Records" element and the
        ''' shared DCP list.
        ''' </summary>
        Sub WriteAllDCPrecordsToXML(ByRef x As System.Xml.XmlWriter)


            Dim UB As Integer = -1
            Dim i1 As Integer

            x.WriteStartElement("DCP_Records")
            If MOD_3D_Project.Project3D.DCP_Records Is Nothing Then
            Else
                UB = MOD_3D_Project.Project3D.DCP_Records.Count - 1
            End If
            x.WriteAttributeString("ID", UB)
            x.WriteElementString("Number", UB)

            If UB >= 0 Then
                For i1 = 0 To UB
                    MOD_3D_Project.Project3D.DCP_Records(i1).WriteToXML(x, i1)
                Next i1
            End If

            x.WriteEndElement() ' "DCP_Records"

        End Sub
        ''' <summary>
        ''' Clears the shared SPT list, which therefore must not be Nothing here even though the
        ''' writer tolerates Nothing. Records are appended and then filled at their ID, so IDs must
        ''' run 0, 1, 2… in order.
        ''' </summary>
        Sub ReadAllSPTrecords(ByRef XL As System.Xml.XmlNode)
            Dim i1 As Integer


            MOD_3D_Project.Project3D.SptRecords.Clear()
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number"
                        Dim UB As Integer = XN.InnerText
                    Case "SPT_Record"
                        i1 = XN.Attributes("ID").InnerText
                        MOD_3D_Project.Project3D.SptRecords.Add(New SPT_Record)
                        MOD_3D_Project.Project3D.SptRecords(i1).ReadFromXML(XN)
                End Select
            Next XN
        End Sub
        ''' <summary>
        ''' Appends a new CptSounding(0) for each "CPTlog" element and fills the last entry, so
        ''' order alone places each sounding. Any count element is ignored.
        ''' </summary>
        Sub ReadAllCPTrecords(ByRef XL As System.Xml.XmlNode)


            MOD_3D_Project.Project3D.CptRecords.Clear()
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "CPTlog"
                        MOD_3D_Project.Project3D.CptRecords.Add(New CptAnalysis.CptSounding(0))
                        Dim UB As Integer = MOD_3D_Project.Project3D.CptRecords.Count - 1
                        MOD_3D_Project.Project3D.CptRecords(UB).ReadFromXML(XN)
                End Select
            Next XN
        End Sub
        ''' <summary>
        ''' Appends one DCP_Record per "DCP_Record" element in document order; other children are
        ''' skipped.
        ''' </summary>
        Sub ReadAllDCPrecords(ByRef XL As System.Xml.XmlNode)

            MOD_3D_Project.Project3D.DCP_Records.Clear()
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "DCP_Record"
                        Dim myDCP_Record As New DCP_Record
                        myDCP_Record.ReadFromXML(XN)
                        MOD_3D_Project.Project3D.DCP_Records.Add(myDCP_Record)
                    Case Else
                End Select
            Next XN
        End Sub
        ''' <summary>
        ''' LoadTestRecords is an array, so its upper bound comes from GetUpperBound(0), and Nothing
        ''' is written as -1.
        ''' </summary>
        Sub WriteAllLoadTestrecordsToXML(ByRef x As System.Xml.XmlWriter)

            Dim UB As Integer = -1
            Dim i1 As Integer

            x.WriteStartElement("LoadTestRecords")

            If MOD_LoadTest.LoadTestRecords Is Nothing Then
            Else
                UB = MOD_LoadTest.LoadTestRecords.GetUpperBound(0)
            End If
            x.WriteAttributeString("ID", UB)
            x.WriteElementString("Number", UB)

            If UB >= 0 Then
                For i1 = 0 To UB
                    MOD_LoadTest.LoadTestRecords(i1).WriteToXML(x, i1)
                Next i1
            End If

            x.WriteEndElement() '"LoadTestRecords"

        End Sub
        ''' <summary>
        ''' Resets the array to Nothing, then re-dimensions it when "Number" arrives. A
        ''' "LoadTestRecord" seen before "Number", or with an ID beyond the bound, fails on the
        ''' index.
        ''' </summary>
        Sub ReadAllLoadTestRecords(ByRef XL As System.Xml.XmlNode)
            Dim i1 As Integer

            MOD_LoadTest.LoadTestRecords = Nothing
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number"
                        Dim UB As Integer
                        UB = XN.InnerText
                        ReDim MOD_LoadTest.LoadTestRecords(UB)
                    Case "LoadTestRecord"
                        i1 = XN.Attributes("ID").InnerText
                        MOD_LoadTest.LoadTestRecords(i1) = New MOD_LoadTest.LoadTest
                        MOD_LoadTest.LoadTestRecords(i1).ReadFromXML(XN)
                End Select
            Next XN
        End Sub


        ''' <summary>
        ''' Mirrors WriteAllLoadTestrecordsToXML but reads from the lateral array
        ''' LoadTestRecordsLat.
        ''' </summary>
        Sub WriteAllLateralLoadTestrecordsToXML(ByRef x As System.Xml.XmlWriter)

            Dim UB As Integer = -1
            Dim i1 As Integer

            x.WriteStartElement("LateralLoadTestRecords")

            If MOD_LoadTest.LoadTestRecordsLat Is Nothing Then
            Else
                UB = MOD_LoadTest.LoadTestRecordsLat.GetUpperBound(0)
            End If
            x.WriteAttributeString("ID", UB)
            x.WriteElementString("Number", UB)

            If UB >= 0 Then
                For i1 = 0 To UB
                    MOD_LoadTest.LoadTestRecordsLat(i1).WriteToXML(x, i1)
                Next i1
            End If

            x.WriteEndElement() '"LateralLoadTestRecords"

        End Sub
        ''' <summary>
        ''' Mirrors ReadAllLoadTestRecords, including the Number-before-record requirement. It
        ''' matches the same "LoadTestRecord" child name but stores into LoadTestRecordsLat.
        ''' </summary>
        Sub ReadAllLateralLoadTestRecords(ByRef XL As System.Xml.XmlNode)
            Dim i1 As Integer

            MOD_LoadTest.LoadTestRecordsLat = Nothing
            For Each XN As System.Xml.XmlNode In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Number"
                        Dim UB As Integer
                        UB = XN.InnerText
                        ReDim MOD_LoadTest.LoadTestRecordsLat(UB)
                    Case "LoadTestRecord"
                        i1 = XN.Attributes("ID").InnerText
                        MOD_LoadTest.LoadTestRecordsLat(i1) = New MOD_LoadTest.LoadTest
                        MOD_LoadTest.LoadTestRecordsLat(i1).ReadFromXML(XN)
                End Select
            Next XN
        End Sub

#End Region
#Region "DIMENSION THE SOIL SURFACE ARRAY"

        ''' <summary>
        ''' Copies stage MyN's left surface into Xg/Zg. With the option on, it adds a flat extension
        ''' at each end, 50 project widths beyond the limits, at the elevation of the nearest end
        ''' point. Example: Left=0, Right=10 and four surface points (Ne=3) give six entries. Xg(0)
        ''' is -500 with Zg(0) equal to the first point's Y. Entries 1–4 are the surface. Xg(5) is
        ''' 510 with Zg(5)=Zg(4).
        ''' </summary>
        Sub SetGroundSurfaceArray(ByRef MyN As Integer, ByRef Xg() As Double, ByRef Zg() As Double, ByRef OptionIncludeBeyondLimits As Boolean)
            Dim Np As Integer
            Dim Ne As Integer = Stages(MyN).LeftSurface.GetUpperBound(0)
            Dim Dif As Integer
            Dim i As Integer
            ' Dif stays 0 without the option; with it, Dif is 1 and shifts the copied points up
            ' one slot to make room for the left extension.
            If OptionIncludeBeyondLimits Then Dif = 1
            ReDim Xg(Ne + Dif), Zg(Ne + Dif)

            If OptionIncludeBeyondLimits Then
                Xg(0) = ProjectInfo.Left - 50 * (ProjectInfo.Right - ProjectInfo.Left)
                Zg(0) = Stages(MyN).LeftSurface(0).Y
            End If

            For i = Dif To Ne + Dif
                Xg(i) = Stages(MyN).LeftSurface(i - Dif).X
                Zg(i) = Stages(MyN).LeftSurface(i - Dif).Y
            Next i

            If OptionIncludeBeyondLimits Then
                ' With the option on, Np = Ne+2, one slot past the copied points, for the right
                ' extension.
                Np = Ne + Dif + 1
                ReDim Preserve Xg(Np)
                ReDim Preserve Zg(Np)
                i = Np
                Xg(i) = ProjectInfo.Right + 50 * (ProjectInfo.Right - ProjectInfo.Left)
                ' The right extension repeats the last surface elevation, so the far end stays
                ' flat.
                Zg(i) = Zg(i - 1)
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Check if the surface has obstacles
        ''' </summary>
        ''' <param name="MyST">Stage</param>
        ''' <param name="i_EXC1"></param>
        ''' <returns></returns>
        ''' <remarks>If TRUE then an excavation will be done</remarks>
        Function CheckIsLevel(ByRef MyST As StageListHelpers.StageSettings, ByVal i_EXC1 As Integer) As Boolean


            ' Stays False when no segment qualifies, including a surface of a single point, where
            ' the loop does not run.
            CheckIsLevel = False

            Dim i As Integer
            Dim HasX As Boolean
            Dim X1, X2, J1, J2 As Double
            Dim AX, AZ1, AZ2 As Double

            Dim UB As Integer = MyST.LeftSurface.GetUpperBound(0)
            Dim BAS_LEVEL As Double = MyST.LeftSurface(UB).Y
            Dim I1x As Double = MyST.LeftSurface(UB).X
            Dim I1z As Double
            Dim k1 As Double = BAS_LEVEL
            Dim I2x As Double
            Dim I2z As Double

            'Verify if the surface of the counter weight is level

            AX = 0
            For i = 0 To UB - 1
                X1 = MyST.LeftSurface(i).X
                X2 = MyST.LeftSurface(i + 1).X
                AZ1 = MyST.LeftSurface(i).Y
                AZ2 = MyST.LeftSurface(i + 1).Y
                HasX = GeometryHelpers.LinesIntersect(I1x, k1, AX, X1, AZ1, X2, AZ2, J1, I1z)
                ' A segment counts only if at least one end is off the base level, so flat
                ' segments at base level never set True. Example: points (0,5), (10,5), (20,3)
                ' give base 3. Both segments have an end at 5, so either can set True if an
                ' intersection is reported.
                If AZ1 <> BAS_LEVEL Or AZ2 <> BAS_LEVEL Then
                    If HasX Then CheckIsLevel = True
                End If
            Next

        End Function



    End Class
End Module
