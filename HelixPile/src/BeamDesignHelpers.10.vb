' Lays out load records as a column-per-load grid of display strings, rescales their length values
' in place by unit factors, and saves them to XML or rebuilds a list from XML. The results grid is
' indexed as table(field, column): column 0 holds header labels and load m fills column m+1. A
' load with no active stage keeps only its identifying fields, with "-" in the rest. On saving,
' WriteToList gives each record a sequential ID and has it write its own SoilBox element;
' ReadXMLList rebuilds records from SoilBox nodes in document order.
Partial Module BeamDesignHelpers
    Partial Public Class LoadRecord

        Public Sub CreateResultsTableAllWalesCurrentDS(ByRef loads As List(Of LoadRecord),
ByRef table As String(,),
ByRef sections As List(Of WaleSectionModule.WaleSection),
ByRef design As SummaryTableBuilder.DesignSection)
            ' Set per load to True when any stage is active; it decides whether the result fields
            ' are filled or dashed.
            Dim v As Boolean = False
            Dim k As Integer
            Dim j As Integer
            Dim w As Integer
            Dim forceUnitText As String
            Dim stageUnitText As String
            Dim lengthUnitText As String
            ' With no loads, k = -1 leaves a header-only grid and w is never used.
            If loads.Count = 0 Then
                k = -1
            Else
                k = (loads.Count - 1)
                ' The stage scan below reads every load's IsActive up to this bound, so each load
                ' needs at least as many entries as the first one.
                w = loads(0).IsActive.GetUpperBound(0)
            End If
            forceUnitText = "(" & design.ProjectInfo.Unit & ")"
            stageUnitText = "(" & design.ProjectInfo.Height & ")"
            lengthUnitText = "(" & design.ProjectInfo.Angle & ")"
            ' ReDim replaces whatever table held: 66 field rows by k+2 columns, e.g. 3 loads give
            ' table(65, 3). Rows 4 to 13 and 29 to 65 get no header and, for active loads, no
            ' value.
            ReDim table(65, k + 1)
            ' A single stage uses full labels; otherwise shorter labels such as "Pemerg." and
            ' "PredLoad" are used.
            If UnitConversions.StageCount = 1 Then
                table(0, 0) = "Description"
                table(1, 0) = "X" & lengthUnitText
                table(3, 0) = "Z" & lengthUnitText
                table(2, 0) = "Angle"

                table(15, 0) = "Section Name"
                table(16, 0) = "Support"
                table(17, 0) = "Wall"
                table(18, 0) = "Basetype"
                table(19, 0) = "Lx" & lengthUnitText
                table(20, 0) = "Lunbraced" & lengthUnitText
                table(21, 0) = "Bracing L"
                table(22, 0) = "Pwork"
                table(23, 0) = "Pemergency"
                table(24, 0) = "Pompe"
                table(25, 0) = "Stage Jacking" & stageUnitText
                table(26, 0) = "Stage Jacking Overcut" & stageUnitText
                table(27, 0) = "Pmax(ζ)" & forceUnitText
                table(28, 0) = "Pmax(ι)" & forceUnitText

                table(14, 0) = "PredictedLoad" & forceUnitText
            Else
                table(0, 0) = "Description"
                table(1, 0) = "X" & lengthUnitText
                table(3, 0) = "Z" & lengthUnitText
                table(2, 0) = "Angle"

                table(15, 0) = "SectionType"
                table(16, 0) = "Support"
                table(17, 0) = "Wall"
                table(18, 0) = "Basetype"
                table(19, 0) = "Lx" & lengthUnitText
                table(20, 0) = "Lunbraced" & lengthUnitText
                table(21, 0) = "Bracing L"
                table(22, 0) = "Pwork"
                table(23, 0) = "Pemerg."
                table(24, 0) = "Pompe"
                table(25, 0) = "Stage Jacking" & stageUnitText
                table(26, 0) = "Stage Jacking Overcut" & stageUnitText
                table(27, 0) = "Pmax(ζ)" & forceUnitText
                table(28, 0) = "Pmax(ι)" & forceUnitText

                table(14, 0) = "PredLoad" & forceUnitText
            End If

            If k >= 0 Then
                For m = 0 To k
                    ' Offset by one because column 0 holds the headers.
                    j = (m + 1)
                    v = False
                    ' The scan stops at the first active stage; only whether one exists matters.
                    For l = 0 To w
                        If loads(m).IsActive(l) Then
                            v = True
                            Exit For
                        End If
                    Next
                    table(0, j) = loads(m).Name
                    ' The rounded Double is converted implicitly to a string when stored.
                    table(1, j) = Math.Round(loads(m).PositionX, 2)
                    table(3, j) = Math.Round(loads(m).PositionZ, 2)
                    table(2, j) = Math.Round(loads(m).Angle, 3)

                    ' Index, Wallindex and, further down, MaxStageIndex are used directly as list
                    ' positions, so each must be in range for sections, MyWall and Stages.
                    table(15, j) = sections(loads(m).Index).Name
                    table(16, j) = CStr(loads(m).Supportindex)
                    table(17, j) = design.MyWall(loads(m).Wallindex).Name
                    ' This default stays in row 18 for a load with no active stage.
                    table(18, j) = "Not Exist"
                    If v = True Then
                        ' Prefix "BL-" when the load is not a point load, "PL-" when it is,
                        ' followed by BaseType.
                        If loads(m).IsPointLoad = False Then
                            table(18, j) = "BL-" & loads(m).BaseType
                        Else
                            table(18, j) = "PL-" & loads(m).BaseType
                        End If
                        table(19, j) = Math.Round(loads(m).LoadX, 2)
                        table(20, j) = Math.Round(loads(m).LunbracedY, 2)
                        ' Shows the stage number and that stage's name, e.g. "2 - " followed by
                        ' the name of stage 2.
                        table(21, j) = CStr(loads(m).MaxStageIndex) & " - " & design.Stages(loads(m).MaxStageIndex).Name
                        table(22, j) = Math.Round(loads(m).Bending, 2)
                        table(23, j) = Math.Round(loads(m).MaxStressMoment, 2)
                        table(24, j) = Math.Round(loads(m).AxialForce2, 2)
                        ' These values, and row 14 below, round to the project's Decimal setting
                        ' rather than a fixed 2 places.
                        table(25, j) = Math.Round(loads(m).MaxBending, design.ProjectInfo.Decimal)
                        table(26, j) = Math.Round(loads(m).MaxMomentYEnvelope, design.ProjectInfo.Decimal)
                        table(27, j) = Math.Round(loads(m).Pmax, design.ProjectInfo.Decimal)
                        table(28, j) = Math.Round(loads(m).ColumnIndexAe, design.ProjectInfo.Decimal)

                        table(14, j) = Math.Round(loads(m).Demand, design.ProjectInfo.Decimal)
                    Else
                        ' Inactive loads get "-" in rows 19 through 65; row 14 is below that
                        ' range, so it stays empty.
                        For n = 19 To table.GetUpperBound(0)
                            table(n, j) = "-"
                        Next n
                    End If

                Next
            End If

        End Sub
        ''' <summary>
        ''' Scales the fields in place, so each call multiplies again: with U.L = 1000, PositionX
        ''' 2.5 becomes 2500, and a second call makes it 2500000. Nuser is scaled by U.PoissonRatio,
        ''' not by U.L.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            PositionX *= U.L
            PositionZ *= U.L
            LuserY *= U.L
            Nuser *= U.PoissonRatio
            tempXface *= U.L
            ' Lengths round to U.h places and Nuser to U.rF places.
            If DoRound = True Then
                PositionX = Math.Round(PositionX, U.h)
                PositionZ = Math.Round(PositionZ, U.h)
                LuserY = Math.Round(LuserY, U.h)
                Nuser = Math.Round(Nuser, U.rF)
                tempXface = Math.Round(tempXface, U.h)
            End If
        End Sub
        ''' <summary>
        ''' Wraps all records in one element named elementName with a fixed Version attribute.
        ''' </summary>
        Public Shared Sub WriteToList(ByRef writer As Xml.XmlWriter, ByRef items As List(Of LoadRecord), ByRef elementName As String)
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("Version", "26.0.4.1")

            ' Starts at -1 so the first record gets ID "0", then "1", "2", and so on.
            Dim K As Integer = -1
            For Each bin In items
                K = K + 1
                bin.WriteToXML(writer, CStr(K))
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Writes one record as a SoilBox element, turning each value into element text.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ID As String)
            w.WriteStartElement("SoilBox")
            w.WriteAttributeString("ID", ID)
            Dim INST0 As Integer
            ' This is the upper bound, not the length: five stages give 4, and that 4 is written
            ' as both Count and LastStage. AxialForce is read up to the same bound.
            Dim LastStage As Integer = IsActive.GetUpperBound(0)
            w.WriteElementString("x", PositionX)
            w.WriteElementString("Name", Name)
            w.WriteElementString("z", PositionZ)
            w.WriteElementString("BaseType", BaseType)
            w.WriteElementString("IsPointLoad", IsPointLoad)
            w.WriteElementString("Index", Index)
            w.WriteElementString("Angle", Angle)
            w.WriteElementString("Wallindex", Wallindex)
            w.WriteElementString("Supportindex", Supportindex)
            w.WriteElementString("Ntype", Ntype)
            w.WriteElementString("Nuser", Nuser)
            w.WriteElementString("Npercent", Npercent)
            w.WriteElementString("LunbracedY", LunbracedY)
            w.WriteElementString("Ltotal", Ltotal)
            w.WriteElementString("Lx", LoadX)
            w.WriteElementString("LuserY", LuserY)
            w.WriteElementString("tempXface", tempXface)

            w.WriteElementString("WalerSectionType", WalerSectionType)
            w.WriteElementString("TypeUnbracedY", TypeUnbracedY)
            w.WriteElementString("SupportOffset", SupportOffset)

            ' One Active child per stage, carrying its index as ID, the stage flag and the axial
            ' force P.
            w.WriteStartElement("IsActive")
            w.WriteAttributeString("Count", CStr(LastStage))
            w.WriteElementString("LastStage", CStr(LastStage))
            For INST0 = 0 To LastStage
                w.WriteStartElement("Active")
                w.WriteAttributeString("ID", CStr(INST0))
                w.WriteElementString("IsActive", IsActive(INST0))
                w.WriteElementString("P", AxialForce(INST0))
                w.WriteEndElement()
            Next
            w.WriteEndElement()

            ' Closes SoilBox; every start above must have a matching end for the writer to stay
            ' balanced.
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears items first, so earlier contents are lost even when nodes holds no SoilBox
        ''' entries. Nodes with any other local name are skipped, and each record fills itself
        ''' through ReadXML.
        ''' </summary>
        Public Shared Sub ReadXMLList(ByRef nodes As Xml.XmlNodeList, ByRef items As List(Of LoadRecord))
            items.Clear()


            For Each Fine As Xml.XmlNode In nodes
                Dim Desc As String = Fine.LocalName
                Select Case Desc

                    Case "SoilBox"
                        Dim w As New LoadRecord
                        w.ReadXML(Fine.ChildNodes)
                        items.Add(w)

                End Select


            Next Fine
        End Sub
    End Class
End Module
