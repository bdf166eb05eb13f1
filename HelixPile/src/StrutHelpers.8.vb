Imports System.Xml

Partial Module StrutHelpers

    Partial Public Class Strut
        'waler parameters
        '--------------------------------------------
        '-----------------------------
        '---------------------------------------------------------GENERATE GENERAL ARRAY OF STRUTS
        '-----------------------------------------------------------------------------

        Public Sub ReadXML(ByRef nodelist As XmlNodeList)

            ' Sets fields from the child elements matched by LocalName. Unknown names are skipped,
            ' and a repeated scalar element keeps its last value. CInt, CDbl and CBool throw on
            ' malformed text, and CDbl parses with the current culture.
            For Each node As XmlNode In nodelist

                'go the the sub-classes (lists) based on the node local name (list name is = local name + "S" OR User defined)
                Select Case node.LocalName
                    Case "NAME" 'READ THE NAME
                        Me.Name = node.InnerText
                    ' String cases are matched exactly, so this element must keep this mixed
                    ' casing while the others are upper case.
                    Case "SP_Index"
                        Me.SP_Index = CInt(node.InnerText)
                    Case "STRUTSECTIONTYPE"
                        Me.StrutSectionType = CInt(node.InnerText)
                    Case "ISCONCRETE"
                        Me.IsConcrete = CBool(node.InnerText)
                    ' Components read from the child elements are added through the helper into
                    ' the existing HYDcomponents list.
                    Case "HYDCOMPONENTS"
                        'READ THE HYD COMPONENTS
                        Dim HYDcomponentsnodelist As XmlNodeList = node.ChildNodes
                        HydraulicComponent.ReadXMLlist(HYDcomponentsnodelist, HYDcomponents)

                    ' N1 and N2 hold the start and end node indices that ReadjustForDeletedNode
                    ' later shifts.
                    Case "N1"
                        Me.StartNodeIndex = CInt(node.InnerText)
                    Case "USEWALEN1"
                        Me.UseWaleN1 = CBool(node.InnerText)
                    Case "WL1_INDEX"
                        Me.WL1_Index = CInt(node.InnerText)
                    Case "OFFSET1"
                        Me.OFFset1 = CDbl(node.InnerText)
                    Case "N2"
                        Me.EndNodeIndex = CInt(node.InnerText)
                    Case "USEWALEN2"
                        Me.UseWaleN2 = CBool(node.InnerText)
                    Case "WL2_INDEX"
                        Me.WL2_Index = CInt(node.InnerText)
                    Case "OFFSET2"
                        Me.OFFset2 = CDbl(node.InnerText)
                    Case "USERACTIVE"
                        Me.UserActive = CBool(node.InnerText)
                    ' The helper fills IsActive from the element, and the stage lookups clamp
                    ' against this array.
                    Case "ISACTIVE"
                        'READ THE IsActive array
                        XmlStore.ReadBooleanArrayFromXML(node, Me.IsActive)
                    Case "GENMULTIPLE"
                        Me.GenMultiple = CBool(node.InnerText)
                    Case "S"
                        Me.Spacing = CDbl(node.InnerText)
                    Case "GENERALTYPE"
                        Me.GENERALTYPE = CInt(node.InnerText)
                    Case "ANGLEZ"
                        Me.AngleZ = CDbl(node.InnerText)
                    Case "ANGLEXY"
                        Me.AngleXY = CDbl(node.InnerText)
                    Case "USECUSTOMLENGTH"
                        Me.UseCustomL = CBool(node.InnerText)
                    Case "LUSER"
                        Me.Luser = CDbl(node.InnerText)
                    Case "SUPPORT"

                        ' An existing support object is reused and updated in place; one is
                        ' created only when none exists yet.
                        If Me.MySupport Is Nothing Then
                            Me.MySupport = New SoilReinforcement.Support
                            'READ THE SUPPORT NODE
                        End If

                        Dim supportnodelist As XmlNodeList = node.ChildNodes
                        Me.MySupport.ReadXML(supportnodelist)

                    Case "LENGTHPTS"

                        'READ THE LENGTHPTS
                        Dim lengthptslist As XmlNodeList = node.ChildNodes
                        ' Length points read here are later moved by RepositiionLengthPoints using
                        ' their stored Length.
                        NodeSupport.Node.ReadXMLlist(lengthptslist, Me.LengthPTS)
                    Case "TAG"
                        Me.Tag = node.InnerText
                    Case "ATTACHEDSTARTPLATETAG"
                        Me.AttachedStartPlateTag = node.InnerText
                    Case "ATTACHEDENDPLATETAG"
                        Me.AttachedEndPlateTag = node.InnerText
                    Case "ENDCONNECTIONITEMTAG"
                        Me.EndConnectionItemTag = node.InnerText
                    Case "OFFSETFROMEND"
                        Me.OffsetFromEnd = CBool(node.InnerText)
                    Case "TIMELINEACTIVESTATE"
                        Me.TimeLineActiveState = CInt(node.InnerText)
                    Case "STARTCONNECTIONITEMTAG"
                        Me.StartConnectionItemTag = node.InnerText
                    Case "OFFSETSTARTFROMEND"
                        Me.OffsetStartFromEnd = CBool(node.InnerText)
                    Case "WL1_TAG"
                        Me.WL1_TAG = node.InnerText
                    Case "WL2_TAG"
                        Me.WL2_TAG = node.InnerText
                    Case "CONNECTENDITEMTYPE"
                        Me.ConnectEndItemType = CInt(node.InnerText)
                    Case "CONNECTSTARTITEMTYPE"
                        Me.ConnectStartItemType = CInt(node.InnerText)
                    ' Z1 and Z2 are stored as the two end elevations.
                    Case "Z1"
                        Me.ElevationOne = CDbl(node.InnerText)
                    Case "Z2"
                        Me.ElevationTwo = CDbl(node.InnerText)
                    Case "STAGEPROPERTIES"
                        'READ THE STAGE PROPERTIES OF THE STRUTS
                        Dim stagepropsnodelist As XmlNodeList = node.ChildNodes
                        ' Stage entries read here are what IsPrestressed and GetStagePrestress
                        ' search by stage number.
                        SoilReinforcement.SupportStage.ReadXMLlist(stagepropsnodelist, StageProperties)
                    Case "CONNECTIONS"
                        'READ THE CONNECETED ITEMS
                        Dim AttachedNodelist As XmlNodeList = node.ChildNodes
                        SupportElements.ElementConnector.ReadXMLList(AttachedNodelist, MyConnect)

                    Case "STARTCONNECTIONFIXITY"
                        Me.StartConnectionFixity = CInt(node.InnerText)
                    Case "ENDCONNECTIONFIXITY"
                        Me.EndConnectionFixity = CInt(node.InnerText)

                End Select

            Next


        End Sub

        ''' <summary>
        ''' Decides whether the strut works in stage StageN. For a clean design, a user-active strut
        ''' attached to a wale at its start follows the waler: it reads the design section's
        ''' Supports2 entry when the waler is user-active with SP_Index of at least 1, otherwise the
        ''' waler's own flags. Other struts use their own flags. A dirty design uses
        ''' TimeLineActiveState instead.
        ''' </summary>
        Public Function SupportIsActive(ByVal StageN As Integer, ByRef MyWPList As List(Of WallModel.WallPerimeter), ByRef MyWaleList As List(Of WalerAnalysis.Waler), ByRef My_DS_BoreLocation() As SummaryTableBuilder.DesignSection) As Boolean

            Dim r As Boolean = True
            Dim DS_index, WP_Index, tempstage, index As Integer

            ' Any exception falls through to return r, which is True unless it was assigned before
            ' the failure.
            Try
                If CountryLookup.ProjectModel.IsDesignDirty = False Then
                    'THE CONSTRUCTION TAKES PLACE DIRECTLY IN THE STAGES
                    'get the overall user defined status of the strut
                    If Me.UserActive = True And Me.UseWaleN1 = True Then
                        ' Without design sections, a wale-attached strut falls back to its own
                        ' flags.
                        If Not My_DS_BoreLocation Is Nothing Then
                            'now get the status of the waler that is attached to the strut
                            WP_Index = MyWaleList(Me.WL1_Index).WP_Index
                            DS_index = MyWPList(WP_Index).DS_Index
                            tempstage = MyWaleList(Me.WL1_Index).SP_Index
                            'if i define the waple as temporary, then get the stage that it is removed
                            If MyWaleList(Me.WL1_Index).UserActive = True And tempstage >= 1 Then
                                ' The stage is clamped to the flag array's upper bound, e.g.
                                ' StageN 9 with bound 6 reads entry 6.
                                index = Math.Min(StageN, My_DS_BoreLocation(DS_index).Supports2(tempstage).IsActive.GetUpperBound(0))
                                r = My_DS_BoreLocation(DS_index).Supports2(tempstage).IsActive(index)
                            Else
                                index = Math.Min(StageN, MyWaleList(Me.WL1_Index).IsActive.GetUpperBound(0))
                                r = MyWaleList(Me.WL1_Index).IsActive(index)
                            End If
                        Else
                            index = Math.Min(StageN, Me.IsActive.GetUpperBound(0))
                            r = Me.IsActive(index)
                        End If

                    Else
                        index = Math.Min(StageN, Me.IsActive.GetUpperBound(0))
                        r = Me.IsActive(index)
                    End If
                Else   'ActiveInTimeline = 1 means REMOVED  
                    If Me.TimeLineActiveState > 1 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Catch ex As Exception
            End Try

            Return r


        End Function
        ''' <summary>
        ''' Returns axial stiffness as area times modulus times GeneralInfo.Ratio, taken from the
        ''' part list picked by StrutSectionType. Corner sections double their area for double
        ''' members. Slabs take E from their concrete material. Any other type leaves area and E at
        ''' zero and returns 0. Example: A 0.01, E 200000000 and Ratio 1 give 2000000.
        ''' </summary>
        Public Function GetEA(ByRef myparent As CountryLookup.ProjectModel) As Double

            Dim Section_Area As Double
            Dim E As Double

            'get overall Axial cross section and E modulus
            Select Case Me.StrutSectionType
                Case 0
                    Section_Area = myparent.Corners(Me.SP_Index).BeamData.A
                    If myparent.Corners(Me.SP_Index).IsDoubleMember Then
                        Section_Area = 2 * Section_Area
                    End If
                    E = myparent.Steel(myparent.Corners(Me.SP_Index).SteelMatIndex).E

                Case 1
                    Section_Area = myparent.Hangers(Me.SP_Index).MainStrutSection.BeamData.A
                    E = myparent.Hangers(Me.SP_Index).MainStrutSection.BeamData.E
                Case 2
                    Section_Area = myparent.Stiffeners(Me.SP_Index).Area
                    E = myparent.Stiffeners(Me.SP_Index).ReturnE(myparent.GeneralInfo, myparent.StructuralMaterials)
                Case 3
                    Section_Area = myparent.Slabs(Me.SP_Index).Area
                    E = myparent.Concrete(myparent.Slabs(Me.SP_Index).ConcMatIndex).E
            End Select
            Return Section_Area * E * myparent.GeneralInfo.Ratio

        End Function
        Public Function GetDepthFromGround(ByRef ParentB As CountryLookup.ProjectModel) As Double

            'thjis function catches the longest strut and defines the excavetion depht from the top of this strut
            Dim StruttCoords As List(Of NodeTools.Node) = Nothing
            Dim z_strut As Double
            Dim DSindex As Integer = 0
            Dim DefaultgroundLevel As Double

            ' End nodes are requested for stage 2, and the depth uses the Z of the second node
            ' when at least two come back; otherwise z stays zero.
            StruttCoords = Me.GetStartEndNodes(2, ParentB.Nodes, ParentB.GeneralInfo, ParentB.Walers, Me.UseWaleN1, ParentB, False, True)

            If Not StruttCoords Is Nothing Then
                If StruttCoords.Count > 1 Then z_strut = StruttCoords(1).Z

            End If

            'lets get the top of the struct
            If Me.UseWaleN1 Then
                Try
                    Dim WP_index As Integer = ParentB.Walers(Me.WL1_Index).WP_Index
                    ' A perimeter index below 1 keeps design section 0, and a lookup failure falls
                    ' back to design section 1.
                    If WP_index >= 1 Then
                        DSindex = ParentB.WallPerimeters(WP_index).DS_Index
                    End If

                Catch ex As Exception
                    DSindex = 1
                End Try
            End If

            ' The index is clamped so that an out-of-range perimeter link still reads the last
            ' design section.
            DSindex = Math.Min(DSindex, ParentB.DesignSections.GetUpperBound(0))
            Dim MyDS As SummaryTableBuilder.DesignSection = ParentB.DesignSections(DSindex)
            DefaultgroundLevel = MyDS.GetGroundLevel(1, 1)
            ' Depth is the design section's ground level minus the strut elevation, e.g. ground 0
            ' and z -3.5 give 3.5.
            Return DefaultgroundLevel - z_strut
        End Function
        ''' <summary>
        ''' True when any stage entry with this stage number is flagged as prestressed; an empty
        ''' list gives False.
        ''' </summary>
        Public Function IsPrestressed(ByRef StageNum As Integer) As Boolean

            If Me.StageProperties.Count = 0 Then
                Return False
            Else
                For Each item In Me.StageProperties
                    If item.MyN = StageNum Then
                        If item.IsPrestressed = True Then Return True
                    End If
                Next
            End If

            Return False
        End Function
        ''' <summary>
        ''' Returns the Prestress of the first prestressed entry for the stage, or a resource
        ''' default when there is none.
        ''' </summary>
        Public Function GetStagePrestress(ByRef StageNum As Integer) As Double

            If Me.StageProperties.Count = 0 Then
                Return BinaryResources.GetDouble(8)
            Else
                For Each item In Me.StageProperties
                    If item.MyN = StageNum Then
                        If item.IsPrestressed = True Then Return item.Prestress
                    End If
                Next
            End If

            Return BinaryResources.GetDouble(8)
        End Function

    End Class

End Module
