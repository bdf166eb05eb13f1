' Holds the settings for placing subway stations: the optimization type, four weighting factors,
' spacing and size limits, a search zone and three lists of candidate stations, with XML save and
' load. Saving runs SaveXMLfileIfNeeded, then SaveXMLFile, then WriteToXML, which writes the
' scalar values, then the candidate lists through StationCandidate.WriteXMLlist, then the search
' zone. Loading runs GetFromXMLfile or GetFromXMLfileOnlyStations into ReadXML or
' ReadXMLonlyStations, which hand each candidate list to StationCandidate.ReadXMLlist.
' StationCandidate writes and reads its own points, segments and road references inside each list
' item.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports netDxf
Imports netDxf.Entities

Imports DXFEntityType = netDxf.Entities.EntityType

Imports CIrange = System.Int32 'Global alias
Imports STDT = System.Double 'Global alias
Imports System.Xml
Imports dxfWriter = netDxf.DxfDocument 'Global Alias

Partial Module StationPlanning
#Region "Classes"

    Public Class StationSettings
        Public TAG_SUBWAY_ALIGNMENT As String
        ''' <summary>
        ''' Holds one of the three constants below; ReturnWeightedCost selects its branch on this
        ''' value.
        ''' </summary>
        Public OptimizationType As Int32
        Public Const CostBased As Int32 = 0
        Public Const Disabled As Int32 = 1
        Public Const NetworkBased As Int32 = 2

        Public Factor_Construction_Cost As Double = 9
        Public Factor_Service_Level_Improvement As Double = 9
        Public Factor_LongTermOperational As Double = 9
        Public Factor_DamageCost As Double = 8


        Public StartStations As New List(Of StationCandidate)
        Public StationOptions As New List(Of StationCandidate)
        Public EndStations As New List(Of StationCandidate)
        Public SearchZone As New AreaDetector.ProjectArea

        Public MinDistanceBetweenStations As Double
        Public MaxDistanceBetweenStations As Double

        ''' <summary>
        ''' These defaults equal the values SetDefault applies for any index other than 1.
        ''' </summary>
        Public StationLength As Double = 317
        Public StationWidth As Double = 326
        ''' <summary>
        ''' Shared, so one value serves every instance, and neither Clone nor the XML methods copy
        ''' it.
        ''' </summary>
        Public Shared UseDefaults As Boolean = False
        Public LimitConstructionCost As Boolean
        Public MaxConstructionCost As Double


        ''' <summary>
        ''' Copies only the scalar settings; the clone gets new empty candidate lists and a new
        ''' search zone. TAG_SUBWAY_ALIGNMENT must be set first, because .Clone is called on it.
        ''' </summary>
        Public Function Clone() As StationSettings
            Clone = New StationSettings With {
                .TAG_SUBWAY_ALIGNMENT = Me.TAG_SUBWAY_ALIGNMENT.Clone,
                .OptimizationType = Me.OptimizationType,
                .Factor_Construction_Cost = Me.Factor_Construction_Cost,
                .Factor_Service_Level_Improvement = Me.Factor_Service_Level_Improvement,
                .Factor_LongTermOperational = Me.Factor_LongTermOperational,
                .Factor_DamageCost = Me.Factor_DamageCost,
                .MinDistanceBetweenStations = Me.MinDistanceBetweenStations,
                .MaxDistanceBetweenStations = Me.MaxDistanceBetweenStations, .StationLength = Me.StationLength, .StationWidth = Me.StationWidth,
                .LimitConstructionCost = Me.LimitConstructionCost,
                .MaxConstructionCost = Me.MaxConstructionCost}
        End Function

        ''' <summary>
        ''' Writes the file only when at least one of the three candidate lists has entries; when
        ''' all are empty, nothing is written and any existing file stays as it is.
        ''' </summary>
        Public Sub SaveXMLfileIfNeeded(ByVal fileStationAlignmentGeneration As String)
            Dim NeedsToBeSaved As Boolean = False
            If Me.StartStations.Count > 0 Then
                NeedsToBeSaved = True
            End If
            If Me.EndStations.Count > 0 Then
                NeedsToBeSaved = True
            End If
            If Me.StationOptions.Count > 0 Then
                NeedsToBeSaved = True
            End If
            If NeedsToBeSaved Then
                Me.SaveXMLFile(fileStationAlignmentGeneration)
            End If
        End Sub

        Public Sub SaveXMLFile(ByVal file As String)
            Try
                ' Any error from the delete, such as a missing file, is swallowed so that writing
                ' still goes ahead.
                My.Computer.FileSystem.DeleteFile(file)
            Catch ex As Exception

            End Try

            Dim w As New XmlTextWriter(file, System.Text.Encoding.UTF8)
            ' Passing True writes standalone="yes" in the XML declaration; the full settings,
            ' including the candidate lists, are written with an empty ID.
            w.WriteStartDocument(True)

            Me.WriteToXML(w, "", False)
            w.WriteEndDocument()
            w.Close()

        End Sub

        Public Sub GetFromXMLBaseFileIfitExists(ByRef file As String)
            ' The station file path is the given path with ".SSAG" appended, so "plan.xml" becomes
            ' "plan.xml.SSAG"; only the candidate lists are loaded from it.
            Dim file_Subway_Alignment_Generation As String = file & ".SSAG"
            If My.Computer.FileSystem.FileExists(file_Subway_Alignment_Generation) Then
                Me.GetFromXMLfileOnlyStations(file_Subway_Alignment_Generation)
            End If
        End Sub

        Public Function GetFromXMLfile(ByRef file As String) As Boolean

            ' The UnitConversions flag is reset before any values are read.
            UnitConversions.IsCalculated = False
            GetFromXMLfile = False
            Dim NodeList_Line As XmlNodeList = XmlStore.ReturnXmlNodeList(file, "StationPositionOptimization")
            ' Of the nodes XmlStore returns for "StationPositionOptimization", only those named
            ' StationPositionFixedList_Sets are read; the result is True if at least one was
            ' found.
            For Each mNode As XmlNode In NodeList_Line
                Select Case mNode.LocalName
                    Case "StationPositionFixedList_Sets"
                        Me.ReadXML(mNode.ChildNodes)
                        GetFromXMLfile = True
                End Select
            Next

        End Function

        Public Function GetFromXMLfileOnlyStations(ByRef file As String) As Boolean

            UnitConversions.IsCalculated = False
            GetFromXMLfileOnlyStations = False
            Dim NodeList_Line As XmlNodeList = XmlStore.ReturnXmlNodeList(file, "StationPositionOptimization")
            ' Same lookup as GetFromXMLfile, but only the candidate lists are taken from the
            ' matching nodes.
            For Each mNode As XmlNode In NodeList_Line
                Select Case mNode.LocalName
                    Case "StationPositionFixedList_Sets"
                        Me.ReadXMLonlyStations(mNode.ChildNodes)
                        GetFromXMLfileOnlyStations = True
                End Select
            Next

        End Function

        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, ByVal WriteOnlyBasic As Boolean, Optional ByVal GENNAME As String = "StationPositionOptimization")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TAG_SUBWAY_ALIGNMENT", Me.TAG_SUBWAY_ALIGNMENT)
            ' Numbers and Booleans become text through Visual Basic's implicit conversion, and
            ' ReadXML converts them back the same way.
            w.WriteElementString("OptimizationType", Me.OptimizationType)
            w.WriteElementString("Factor_Construction_Cost", Me.Factor_Construction_Cost)
            w.WriteElementString("Factor_Service_Level_Improvement", Me.Factor_Service_Level_Improvement)
            w.WriteElementString("Factor_LongTermOperational", Me.Factor_LongTermOperational)
            w.WriteElementString("Factor_DamageCost", Me.Factor_DamageCost)
            w.WriteElementString("MinDistanceBetweenStations", Me.MinDistanceBetweenStations)
            w.WriteElementString("MaxDistanceBetweenStations", Me.MaxDistanceBetweenStations)
            w.WriteElementString("StationLength", Me.StationLength)
            w.WriteElementString("StationWidth", Me.StationWidth)
            w.WriteElementString("LimitConstructionCost", Me.LimitConstructionCost)
            w.WriteElementString("MaxConstructionCost", Me.MaxConstructionCost)
            ' With WriteOnlyBasic set, the three candidate lists are left out, but the search zone
            ' below is still written.
            If WriteOnlyBasic = False Then

                StationCandidate.WriteXMLlist(w, Me.StartStations, "", "StartStationPositions")
                StationCandidate.WriteXMLlist(w, Me.EndStations, "", "EndStationPositions")
                StationCandidate.WriteXMLlist(w, Me.StationOptions, "", "StationOptions")
            End If

            Me.SearchZone.WriteToXML(w, "", "SearchZone")

            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            ' The lists are cleared first, so reading replaces candidates instead of appending.
            ' Scalar fields whose element is absent keep their current values.
            StationOptions.Clear()
            StartStations.Clear()
            EndStations.Clear()
            For Each mNode As XmlNode In nodes

                Select Case mNode.LocalName


                    Case "TAG_SUBWAY_ALIGNMENT"
                        Me.TAG_SUBWAY_ALIGNMENT = mNode.InnerText
                    Case "OptimizationType"
                        ' InnerText is converted implicitly to the field's type, so text that is
                        ' not a number, or not True or False for the Boolean, throws an
                        ' InvalidCastException.
                        Me.OptimizationType = mNode.InnerText
                    Case "Factor_Construction_Cost"
                        Me.Factor_Construction_Cost = mNode.InnerText
                    Case "Factor_Service_Level_Improvement"
                        Me.Factor_Service_Level_Improvement = mNode.InnerText
                    Case "Factor_LongTermOperational"
                        Me.Factor_LongTermOperational = mNode.InnerText
                    Case "Factor_DamageCost"
                        Me.Factor_DamageCost = mNode.InnerText
                    Case "StartStationPositions"

                        StationCandidate.ReadXMLlist(mNode.ChildNodes, StartStations)

                    Case "EndStationPositions"
                        StationCandidate.ReadXMLlist(mNode.ChildNodes, EndStations)

                    Case "StationOptions"
                        StationCandidate.ReadXMLlist(mNode.ChildNodes, StationOptions)


                    Case "SearchZone"
                        SearchZone.ReadXML(mNode.ChildNodes)

                    Case "MinDistanceBetweenStations"
                        Me.MinDistanceBetweenStations = mNode.InnerText
                    Case "MaxDistanceBetweenStations"
                        Me.MaxDistanceBetweenStations = mNode.InnerText


                    Case "StationLength"
                        Me.StationLength = mNode.InnerText
                    Case "StationWidth"
                        Me.StationWidth = mNode.InnerText
                    Case "LimitConstructionCost"
                        Me.LimitConstructionCost = mNode.InnerText
                    Case "MaxConstructionCost"
                        Me.MaxConstructionCost = mNode.InnerText

                    ' Elements with other names are ignored.
                    Case Else

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Unlike ReadXML, this clears no list, so candidates read here are appended to the ones
        ''' already held; scalar settings are left untouched.
        ''' </summary>
        Public Sub ReadXMLonlyStations(ByRef nodes As XmlNodeList)
            For Each mNode As XmlNode In nodes

                Select Case mNode.LocalName


                    Case "StartStationPositions"

                        StationCandidate.ReadXMLlist(mNode.ChildNodes, StartStations)

                    Case "EndStationPositions"
                        StationCandidate.ReadXMLlist(mNode.ChildNodes, EndStations)

                    Case "StationOptions"
                        StationCandidate.ReadXMLlist(mNode.ChildNodes, StationOptions)

                    Case Else

                End Select
            Next
        End Sub
        Public Sub SetDefault(ByRef index As Int32)

            ' Index 1 gives a 628 by 89 station; any other index gives 317 by 326.
            If index = 1 Then
                Me.StationLength = 628
                Me.StationWidth = 89
            Else
                Me.StationLength = 317
                Me.StationWidth = 326
            End If
        End Sub


    End Class

    ''' <summary>
    ''' A candidate station holds its alignment nodes, the points written as PointInAreas, its
    ''' station segments and lists of integer road references.
    ''' </summary>
    Public Class StationCandidate
        Public Segments As New List(Of AlignmentModule.Station)
        Public Nodes As New List(Of SlabReinforcement.SlabPoint)
        Public Obstacles As New List(Of SlabReinforcement.SlabPoint)
        Public RoadRefs As New List(Of System.Collections.Generic.List(Of Int32))

        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "StationPositionCandidate")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' Nodes are stored under "ALIGNMENT" and Obstacles under "PointInAreas", which are the
            ' names ReadXML matches.
            XmlStore.WriteNode3DListToXML(w, Me.Nodes, "ALIGNMENT", "ALIGNMENT")
            XmlStore.WriteNode3DListToXML(w, Me.Obstacles, "PointInAreas", "PointInAreas")

            AlignmentModule.Station.WriteXMLlist(w, Me.Segments, "")
            AlignmentModule.Station.WriteXmlRoadref(w, Me.RoadRefs, "RoadRef")
            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            ' Child elements are matched by name, so their order does not matter, and items are
            ' appended to the existing lists.
            For Each mNode As XmlNode In nodes
                Select Case mNode.LocalName
                    Case "ALIGNMENT"
                        XmlStore.ReadNode3DListFromXML(mNode, Me.Nodes)
                    Case "PointInAreas"
                        XmlStore.ReadNode3DListFromXML(mNode, Obstacles)
                    Case "StationPositionCandidateList"
                        ' Segments are read back from an element named
                        ' StationPositionCandidateList.
                        AlignmentModule.Station.ReadXMLlist(mNode.ChildNodes, Segments)
                    Case "RoadRef"
                        AlignmentModule.Station.ReadXMLlistRoadRef(mNode.ChildNodes, RoadRefs)

                End Select

            Next
        End Sub

        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef list As List(Of StationCandidate), ByRef ID As String, Optional ByRef GENNAME As String = "StationPositionCandidateList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' Starting at -1 and adding 1 before each write gives zero-based IDs, so the first
            ' item gets ID 0 and the third gets ID 2. An empty list still writes an empty wrapper
            ' element.
            Dim ItemIndex As Int32 = -1
            For Each mItem As StationCandidate In list
                ItemIndex += 1
                mItem.WriteToXML(w, ItemIndex, "Item")
            Next
            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef list As List(Of StationCandidate))
            For Each mNode As XmlNode In nodes
                Select Case mNode.LocalName
                    ' Each child named Item becomes a new candidate appended to the list; children
                    ' with other names are skipped, and the list is not cleared here.
                    Case "Item"
                        Dim mItem As New StationCandidate
                        mItem.ReadXML(mNode.ChildNodes)
                        list.Add(mItem)
                End Select
            Next
        End Sub


    End Class

#End Region
End Module
