' Reads a CPT borehole XML file into CptSounding objects, each holding an array of SoilLayer2
' layers, and appends them to the caller's list. The file is streamed node by node: each element
' start records its name, and the next text node is routed by that name either to a sounding field
' or to a field of the current layer. A gpnsamples value opens a sounding, each cpstartd opens the
' next layer, and the cpgammab value of the last declared layer closes the sounding. Completed
' soundings are gathered first and merged into the caller's list only if at least one was
' completed.
Imports System.Xml

Partial Module CptAnalysis
    Partial Public Class CptImporter ' CLASS FOR BOREHOLE - READ XML -------------------------------------------------------------------------
        ''' <summary>
        ''' ELIMINA_PROVE_ESISTENTI decides whether the caller's list is cleared before the new
        ''' soundings are appended, and project supplies the unit system for the working sounding.
        ''' </summary>
        Public Sub ReadXMLcpt(ByVal input_xml_file As String, ByRef Lista_PROVE As List(Of CptSounding), ByRef ELIMINA_PROVE_ESISTENTI As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2)
            Dim xmlDoc = New System.Xml.XmlDocument()
            xmlDoc.XmlResolver = Nothing
            ' Load parses the whole file before streaming starts, so malformed XML raises an
            ' exception before any sounding is built; with no resolver set, external references
            ' are not fetched.
            xmlDoc.Load(input_xml_file)
            Dim nodeList = xmlDoc.GetElementsByTagName("cptdata")
            Dim ActualFlag As String
            Dim ActualValues As String
            Dim CPT_id As Integer
            Dim CPT_CounterID As Integer
            Dim LastIndex As Integer
            ' One working sounding is filled element by element for every sounding in the file;
            ' its fields are reset after each one is stored.
            Dim SAMPLE As New CptSounding(project.UnitSystem)
            Dim SAMPLE_ As List(Of CptSounding) = New List(Of CptSounding)
            Dim Reader As Xml.XmlReader = New Xml.XmlTextReader(input_xml_file) With {.XmlResolver = Nothing}
            While (Reader.Read())
                Dim NODO As XmlNodeType = Reader.NodeType
                Select Case NODO
                    Case XmlNodeType.Element
                        ' The element name stays the routing key until the next element starts;
                        ' whitespace between tags arrives as a Whitespace node, not Text, so it
                        ' does not reach the text branch.
                        ActualFlag = Reader.Name.ToString
                        If ActualFlag = vbNullString Then
                        End If
                        If ActualFlag = "GPSN" Then
                            CPT_id = CPT_id
                        End If
                    Case XmlNodeType.Text
                        ActualValues = Reader.Value.ToString
                        ' Text is assigned as read, relying on implicit conversion to each
                        ' property's type; an element with no text produces no text node and
                        ' leaves its field unchanged.
                        Select Case ActualFlag
                            Case "cptdata"

                            ' Opens a sounding: with 3 samples, LastIndex is 2 and CPT_id is reset
                            ' to -1, so the cpstartd values that follow fill layers 0, 1 and 2 of
                            ' the emptied LogPoints array.
                            Case "gpnsamples" : SAMPLE.Number_of_Samples = ActualValues
                                LastIndex = SAMPLE.Number_of_Samples - 1
                                CPT_id = -1
                                ReDim SAMPLE.LogPoints(-1)

                            Case "gppoint" : SAMPLE.Test_Depth = ActualValues
                                CPT_id = CPT_id

                            Case "gpwaterd" : SAMPLE.WaterDepth = ActualValues
                                CPT_id = CPT_id
                            Case "gpunit" : SAMPLE.Units = ActualValues

                            ' Every layer field below writes to LogPoints(CPT_id), so each group
                            ' must start with cpstartd, and the file may hold no more cpstartd
                            ' groups per sounding than gpnsamples declares; otherwise the index
                            ' falls outside the array.
                            Case "cpstartd" : CPT_id += 1
                                ' The array grows one slot at a time and keeps the layers already
                                ' read.
                                If CPT_id <= LastIndex AndAlso CPT_id >= SAMPLE.LogPoints.Length Then ReDim Preserve SAMPLE.LogPoints(CPT_id)
                                SAMPLE.LogPoints(CPT_id) = New SoilLayer2
                                SAMPLE.LogPoints(CPT_id).StartDepth = (ActualValues)

                            Case "cpendd" : SAMPLE.LogPoints(CPT_id).EndDepth = (ActualValues)
                            Case "cpcolor" : SAMPLE.LogPoints(CPT_id).Color = (ActualValues)
                            Case "cpqc" : SAMPLE.LogPoints(CPT_id).MeanQt = (ActualValues)
                            Case "cpqcb" : SAMPLE.LogPoints(CPT_id).StdDevQt = (ActualValues)
                            Case "cpqf" : SAMPLE.LogPoints(CPT_id).MeanFriction = (ActualValues)
                            Case "cpqfb" : SAMPLE.LogPoints(CPT_id).StdDevFriction = (ActualValues)
                            Case "cpic" : SAMPLE.LogPoints(CPT_id).MeanIc = (ActualValues)
                            Case "cpsbttacks" : SAMPLE.LogPoints(CPT_id).SBTn = (ActualValues)
                            Case "cpsbttacksp" : SAMPLE.LogPoints(CPT_id).SBTnDescription = (ActualValues)
                            Case "cpksbt" : SAMPLE.LogPoints(CPT_id).MeanKsbt = (ActualValues)
                            Case "cpksbtb" : SAMPLE.LogPoints(CPT_id).StdDevKsbt = (ActualValues)
                            Case "cpn" : SAMPLE.LogPoints(CPT_id).MeanN60 = (ActualValues)
                            Case "cpnb" : SAMPLE.LogPoints(CPT_id).StdDevN60 = (ActualValues)

                            Case "cpes" : SAMPLE.LogPoints(CPT_id).MeanEs = (ActualValues)
                            Case "cpesb" : SAMPLE.LogPoints(CPT_id).StdDevEs = (ActualValues)
                            Case "cpdr" : SAMPLE.LogPoints(CPT_id).MeanDr = (ActualValues)
                            Case "cpdrb" : SAMPLE.LogPoints(CPT_id).StdDevDr = (ActualValues)
                            Case "cpphi" : SAMPLE.LogPoints(CPT_id).MeanPhi = (ActualValues)
                            Case "cpphib" : SAMPLE.LogPoints(CPT_id).StdDevPhi = (ActualValues)
                            Case "cpm" : SAMPLE.LogPoints(CPT_id).MeanM = (ActualValues)
                            Case "cpmb" : SAMPLE.LogPoints(CPT_id).StdDevM = (ActualValues)
                            Case "cpg0" : SAMPLE.LogPoints(CPT_id).MeanG0 = (ActualValues)
                            Case "cpg0b" : SAMPLE.LogPoints(CPT_id).StdDevG0 = (ActualValues)
                            Case "cpsu" : SAMPLE.LogPoints(CPT_id).MeanSu = (ActualValues)
                            Case "cpsub" : SAMPLE.LogPoints(CPT_id).StdDevSu = (ActualValues)
                            Case "cpsuratio" : SAMPLE.LogPoints(CPT_id).MeanSuRatio = (ActualValues)
                            Case "cpsuratiob" : SAMPLE.LogPoints(CPT_id).StdDevSuRatio = (ActualValues)
                            Case "cpocr" : SAMPLE.LogPoints(CPT_id).MeanOCR = (ActualValues)
                            Case "cpocrb" : SAMPLE.LogPoints(CPT_id).StdDevOCR = (ActualValues)
                            Case "cpgamma" : SAMPLE.LogPoints(CPT_id).MeanGamma = (ActualValues)
                            Case "cpgammab"

                                SAMPLE.LogPoints(CPT_id).StdDevGamma = (ActualValues)
                                ' The sounding is stored only when the last declared layer's
                                ' cpgammab arrives; a sounding whose final layer lacks that value
                                ' is never added.
                                If CPT_id = SAMPLE.Number_of_Samples - 1 Then
                                    CPT_id = CPT_id
                                    CPT_CounterID += 1
                                    ' Soundings are numbered DH_1, DH_2 and so on in file order.
                                    SAMPLE.Name = "DH_" & CPT_CounterID
                                    SAMPLE_.Add(SAMPLE)
                                    SAMPLE.LogPoints = Nothing
                                    SAMPLE.Name = ""
                                    SAMPLE.Number_of_Samples = 1
                                    SAMPLE.Test_Depth = Nothing

                                End If
                            Case Else
                                CPT_id = CPT_id
                        End Select
                    Case XmlNodeType.Attribute
                        ActualValues = Reader.Value.ToString
                    Case XmlNodeType.XmlDeclaration


                    Case Else
                        CPT_id = CPT_id


                End Select


            End While
            ' When no sounding was completed, the method returns before clearing, so the caller's
            ' list stays unchanged even if clearing was requested.
            If CPT_CounterID < 1 Then
                Exit Sub
            End If
            If ELIMINA_PROVE_ESISTENTI Then Lista_PROVE.Clear()
            Lista_PROVE.AddRange(SAMPLE_)


        End Sub

    End Class

End Module
