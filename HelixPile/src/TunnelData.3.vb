Partial Module TunnelData

    ''' <summary>
    ''' Finds the (design section, instance) pair with the highest maximum stress check over the
    ''' segment IDs of instance tid in Section. It then optimises the lining for that pair and
    ''' returns True when at least one lining section was optimised. It returns False straight away
    ''' when Section is not calculated.
    ''' </summary>
    Public Function OptimizeTunnelInstanceLining(ByRef tid As Integer, ByRef Section As Integer, ByRef ss As CountryLookup.ProjectModel) As Boolean

        If Not ss.DesignSections(Section).IsCalculated Then Return False

        Dim sectionlist As New List(Of Integer)
        Dim instancelist As New List(Of Integer)
        Dim SegIDList As New List(Of Integer)

        sectionlist.Add(Section)
        instancelist.Add(tid)

        ' SegIDList collects each distinct lining section ID used by instance tid, with no
        ' duplicates.
        Dim tpres As List(Of HelixPile.TunnelSegmentResults) = ss.DesignSections(Section).DistributedLoads(tid).SegmentResults

        For Each t In tpres
            If Not SegIDList.Contains(t.sectionId) Then SegIDList.Add(t.sectionId)
        Next

        'next find at which section and at which instance maximum stress check is taking place---------------------------------------------

        If ss.DesignSections(Section).DistributedLoads.Count > 1 Then
            For i = 0 To ss.DesignSections(Section).DistributedLoads.Count - 1

                If i <> tid Then
                    '-------------------------------------------------------------------------------------------------
                    tpres = ss.DesignSections(Section).DistributedLoads(i).SegmentResults

                    ' The pair (Section, i) is appended once for each segment whose sectionId is
                    ' not in SegIDList, so one pair can appear several times in the parallel
                    ' lists.
                    For Each t In tpres
                        If Not SegIDList.Contains(t.sectionId) Then
                            sectionlist.Add(Section)
                            instancelist.Add(i)
                        End If
                    Next

                End If
            Next

        End If

        ' Other design sections are scanned only when more than one exists. Uncalculated sections
        ' are skipped, and in each one any instance index equal to tid is also skipped.
        If ss.DesignSections.GetUpperBound(0) > 0 Then
            For j = 0 To ss.DesignSections.GetUpperBound(0)
                If j <> Section Then
                    If ss.DesignSections(j).IsCalculated Then
                        If ss.DesignSections(j).DistributedLoads.Count > 0 Then
                            For i = 0 To ss.DesignSections(j).DistributedLoads.Count - 1
                                If i <> tid Then
                                    '-------------------------------------------------------------------------------------------------
                                    tpres = ss.DesignSections(j).DistributedLoads(i).SegmentResults

                                    For Each t In tpres
                                        If Not SegIDList.Contains(t.sectionId) Then
                                            sectionlist.Add(j)
                                            instancelist.Add(i)
                                        End If
                                    Next
                                    '-------------------------------------------------------------------------------------------------
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        'Until now we have collected all other instances where this section is present
        Dim indextid As Integer = instancelist.Item(0)
        ' The search starts from (Section, tid). Only a strictly greater stress check replaces the
        ' current best, so on a tie the earlier pair in the list is kept.
        Dim sectionid_max = sectionlist.Item(0)
        If instancelist.Count > 1 Then
            Dim maxsc As Double = ss.DesignSections(sectionid_max).DistributedLoads(indextid).ReturnMaxStressCheck(SegIDList)
            Dim sc As Double = 0

            For i = 1 To sectionlist.Count - 1
                '-------------------------------------------------------------------------------------------------
                sc = ss.DesignSections(sectionlist.Item(i)).DistributedLoads(instancelist.Item(i)).ReturnMaxStressCheck(SegIDList)

                If sc > maxsc Then

                    maxsc = sc
                    indextid = instancelist.Item(i)
                    sectionid_max = sectionlist.Item(i)

                End If

            Next
        End If

        Dim IDs_Optimized As New List(Of Integer)

        ' IDs_Optimized is a local list here, and only whether a result list came back decides the
        ' return value.
        Dim X = OptimizeTunnelInstanceLiningBase(ss.DesignSections(sectionid_max).DistributedLoads(indextid), ss.DesignSections(sectionid_max), ss, IDs_Optimized)

        If X IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' For each distinct lining section used by the instance, runs the reinforcement optimiser on
    ''' the segment with the highest StressCheckMax. It returns the updated copies of the lining
    ''' sections, or Nothing when the design section is not calculated or no section was optimised.
    ''' The ID of each optimised section is added to IDsOptimized.
    ''' </summary>
    Public Function OptimizeTunnelInstanceLiningBase(ByRef TunnelSoilInstance As TunnelModel, ByRef ds As SummaryTableBuilder.DesignSection, ByRef ss As CountryLookup.ProjectModel, ByRef IDsOptimized As List(Of Integer)) As List(Of HelixPile.LiningSection)
        If Not ds.IsCalculated Then Return Nothing

        Dim UsedSectionIDs As New List(Of Integer)
        Dim resultList As New List(Of HelixPile.LiningSection)

        Dim resultSectionIDs As New List(Of Integer)

        Dim cc As Integer = -1

        For Each t In TunnelSoilInstance.SegmentResults

            cc += 1

            ' UsedSectionIDs and resultSectionIDs are parallel lists: sectionId maps to the index
            ' of its worst segment. For example, ids [2,5,2] with maxima [0.4,0.9,0.7] keep index
            ' 2 for id 2 and index 1 for id 5. On a tie, the first segment is kept.
            If UsedSectionIDs.Contains(t.sectionId) Then
                Dim ccIndex = UsedSectionIDs.IndexOf(t.sectionId)
                Dim segr2 = TunnelSoilInstance.SegmentResults.Item(resultSectionIDs.Item(ccIndex))
                If t.StressCheckMax > segr2.StressCheckMax Then
                    resultSectionIDs(ccIndex) = cc
                End If
            Else
                UsedSectionIDs.Add(t.sectionId)
                resultSectionIDs.Add(cc)
            End If

        Next

        Dim dDfMin = BinaryResources.GetDouble(1)
        Dim dMaxMin = BinaryResources.GetDouble(50)


        ' When UnitSystem is greater than 1, the diameter bounds become multiples of Scale instead
        ' of the stored values. This pair keys on ds.ProjectInfo, while the beam sizes below key
        ' on ss.GeneralInfo.
        If ds.ProjectInfo.UnitSystem > 1 Then
            dDfMin = ds.ProjectInfo.Scale * 25.4
            dMaxMin = ds.ProjectInfo.Scale * 2.0
        End If


        Dim h_beam As Double = BinaryResources.GetDouble(95)
        Dim t2_beam As Double = BinaryResources.GetDouble(43)

        If ss.GeneralInfo.UnitSystem > 1 Then

            h_beam = ss.GeneralInfo.Scale * BinaryResources.GetDouble(1)
        End If

        If ss.GeneralInfo.UnitSystem > 1 Then

            t2_beam = ss.GeneralInfo.Scale * 0.635
        End If


        Dim dDfMax As Double = BinaryResources.GetDouble(9)
        Dim dDbMinMax As Double = BinaryResources.GetDouble(15)


        Dim DiamBurst As Double = 0
        Dim DiamCircTBM As Double = BinaryResources.GetDouble(3)


        ' Each loop runs on the worst segment of one lining section. Only lining types 0 and 1 are
        ' optimised, and type 2 and any other type add nothing to the result.
        For idx = 0 To resultSectionIDs.Count - 1

            Dim segr As HelixPile.TunnelSegmentResults = TunnelSoilInstance.SegmentResults.Item(resultSectionIDs.Item(idx))

            Dim Lining As HelixPile.LiningSection = ss.LiningSections(segr.sectionId)

            'First check if this section has no problems with longitunall stresses and burst
            Dim jm_MST = GeometryHelpers.Array_FindMaxPoint(segr.StressCheckMaxMST)
            Dim jm_PST = GeometryHelpers.Array_FindMaxPoint(segr.StressCheckMaxPST)

            DiamBurst = 0

            Select Case Lining.type

                Case 0, 1

                    ' DiamCircTBM is reset for every segment, so a value scaled for an earlier
                    ' segment is not carried over. When the instance has rings, it becomes 0.1
                    ' times the minimum TBM reinforcement.
                    DiamCircTBM = BinaryResources.GetDouble(3)

                    'first find ot the amount of reinforcement needed for TBM------------------------------------------------------------------
                    If TunnelSoilInstance.Rings.Count > 0 Then

                        DiamCircTBM = 0.1 * TunnelSoilInstance.ReturnMinTBMreinf
                        TunnelSoilInstance.ReturnMinSealBurstReinforcement()

                    End If

                    ' jp is the stage with the larger of the two maxima. On a tie it stays at the
                    ' moment-check stage.
                    Dim jp As Integer = jm_MST
                    Dim StressCheck = segr.StressCheckMaxMST(jm_MST)
                    If segr.StressCheckMaxPST(jm_PST) > segr.StressCheckMaxMST(jm_MST) Then
                        jp = jm_PST
                        StressCheck = segr.StressCheckMaxPST(jm_PST)
                    End If


                    'The lining is solely responsible for support the sealing sheet using any support beams---------------------------------
                    If (StressCheck > 0) Then

                        '-------------------------------------------------------------------------------------------------------------
                        ''we run an optimization procedure to find the best values for the reinforcement of the section
                        'THis procedure picks the maximum stress check of the force envelope and iterates using this stress check and the corresponding geometry shape until the reinforcement is optimized

                        'IMPORTANT "jp" is got the important node. Its the one.

                        'First set the rebar parameters
                        Dim FailureStrainMax As Double

                        ' FailureStrainMax keeps the Double default of 0 unless stage jp uses the
                        ' wall factor of safety.
                        If ds.Walls(0).Stages(jp).UseWallFS Then

                            FailureStrainMax = ds.Walls(0).Stages(jp).FS_STR_Wall

                        End If
                        'Pass the shape and reinforcement parameters needed for the optimization subroutine

                        Dim concSection As SectionModule.ConcreteSection = ss.LiningSections(segr.sectionId).getconcreteSection
                        ' The concrete code index is taken from the first design section,
                        ' whichever ds is being optimised.
                        Dim CodeIndex As Integer = ss.DesignSections(0).ConcCodeIndex

                        concSection.SetFcFy(ss.Concrete, ss.RebarSteel)
                        concSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(CodeIndex))

                        Dim ReqAssymBurstReinf As Double = TunnelSoilInstance.ReturnMinSealBurstReinforcement
                        '---------------------------------------------------------------------
                        If DiamCircTBM > 0 Then
                            DiamCircTBM *= concSection.FlangeWidth * ds.ProjectInfo.Span
                        End If
                        If ReqAssymBurstReinf > 0 Then
                            ReqAssymBurstReinf *= concSection.FlangeWidth * ds.ProjectInfo.Span
                            DiamCircTBM = Math.Max(ReqAssymBurstReinf, DiamCircTBM)
                        End If


                        ' Every entry of failstrains holds FailureStrainMax. The arrays have one
                        ' entry per load case passed to the optimiser.
                        Dim failstrains(BinaryResources.GetInt(3) - 1) As Double
                        GeometryHelpers.ArraySetVal(failstrains, FailureStrainMax)

                        Dim internalforces(BinaryResources.GetInt(3) - 1) As BeamLoadFunctions.BeamLoad

                        ' Both force entries take stage jp's Mi and Ni at the indices returned by
                        ' DoubleArray_FindMaxPoint, scaled to section totals in the same way as
                        ' the reinforcement above.
                        Dim IndexMax As Integer = GeometryHelpers.DoubleArray_FindMaxPoint(segr.Mi, jp)
                        Dim IndexMin As Integer = GeometryHelpers.DoubleArray_FindMaxPoint(segr.Mi, jp)

                        internalforces(0).MomentX = segr.Mi(IndexMax, jp) * concSection.FlangeWidth * ds.ProjectInfo.Span
                        internalforces(0).AxialForce = segr.Ni(IndexMax, jp) * concSection.FlangeWidth * ds.ProjectInfo.Span

                        internalforces(1).MomentX = segr.Mi(IndexMin, jp) * concSection.FlangeWidth * ds.ProjectInfo.Span
                        internalforces(1).AxialForce = segr.Ni(IndexMin, jp) * concSection.FlangeWidth * ds.ProjectInfo.Span

                        Dim optim As New ShearDesign.ShearCalculator


                        ' The upper diameter bounds are the flange width divided by the beam
                        ' dimensions chosen above.
                        dDfMax = concSection.FlangeWidth / h_beam
                        dDbMinMax = concSection.FlangeWidth / t2_beam

                        Dim MainBarsDesignation As String

                        Dim res As Boolean = optim.OptimizeConcreteSection(concSection, False, SlabDesign.MaterialCodes(CodeIndex), CodeIndex,
                                              ds.ExamineHighSeismicReinfRequire, ds.ProjectInfo, BinaryResources.GetDouble(9),
                                             False, failstrains, internalforces, dDfMin, dMaxMin,
                                              ss.RebarSteel, ss.Concrete, MainBarsDesignation, ds.SizeStandard, False, True,
                                              dDfMax, dDbMinMax, DiamCircTBM, False)

                        ' On success, the reinforcement is read back from concSection and written
                        ' into the object returned by copyme. The lining stored in ss is not
                        ' assigned to here.
                        If res Then

                            IDsOptimized.Add(segr.sectionId)

                            Dim ABC As CompositeLiningSection = CType(ss.LiningSections(segr.sectionId).copyme, CompositeLiningSection)

                            concSection.RStop(0).UseSpacing = True
                            ' Spacing is FlangeWidth / Position2, rounded to Alignment + 1
                            ' decimals. For example, 1000 / 5 gives 200.
                            concSection.RStop(0).Space = Math.Round(concSection.FlangeWidth / concSection.RStop(0).Position2, ds.ProjectInfo.Alignment + 1)
                            If ABC.ReinforcementSets.Count > 0 Then
                                ABC.ReinforcementSets(0) = concSection.RStop(0)
                            End If

                            ' The bottom set is written only when the copy holds exactly as many
                            ' reinforcement sets as the load-case count used above.
                            If ABC.ReinforcementSets.Count = BinaryResources.GetInt(3) Then

                                concSection.RSbot(0).UseSpacing = True
                                concSection.RSbot(0).Space = Math.Round(concSection.FlangeWidth / concSection.RSbot(0).Position2, ds.ProjectInfo.Alignment + 1)
                                ABC.ReinforcementSets(1) = concSection.RSbot(0)
                            End If
                            resultList.Add(ABC)

                        End If

                        '-------------------------------------------------------------------------------------------------------------
                    End If

                Case 2


            End Select
        Next
        '-------------------------------------------------------------------------------------------------------------
        If resultList.Count > 0 Then
            Return resultList
        Else
            Return Nothing

        End If



    End Function

    Partial Class TunnelSection


#Region "Properties"
        ''' <summary>
        ''' This shared counter serves all instances. Starting at -1 makes the first tag "ID0", and
        ''' every section written to XML records its current value.
        ''' </summary>
        Public Shared NextTagNumber As Integer = -1
#End Region
        ''' <summary>
        ''' Passing True assigns a new tag and advances the shared counter. Clone and readXMLString
        ''' pass False so that the counter is not consumed.
        ''' </summary>
        Sub New(ByVal b As Boolean)

            If b Then

                Tag = GetNextTag()

            End If

        End Sub

        ''' <summary>
        ''' Picks default radius and permeability by unit system (1 versus any other), then clears
        ''' HAS_INITIAL_PROP before rebuilding the geometry, so only the "final" lining record is
        ''' attached.
        ''' </summary>
        Sub SetDefault(ByRef OA As ProjectInfoHelper.ProjectInfo2)

            If OA.UnitSystem = 1 Then

                Radius = BinaryResources.GetDouble(85)
                Name = "Round Tunnel"
                Permeability = 5 * 10 ^ (-7)


            Else

                Radius = BinaryResources.GetDouble(43)
                Name = "Round Tunnel"
                Permeability = BinaryResources.GetDouble(795)

            End If

            HAS_INITIAL_PROP = False
            UpdateCircularAnalysisSection(Me)

        End Sub

        ''' <summary>
        ''' Rebuilds Geometry as a closed circle of Radius and does nothing when Radius is zero or
        ''' negative. The ring is made of 70 nodes starting at (0, -Radius), plus a closing node
        ''' that repeats node 0. For example, with Radius 5, node 35 lies at (0, 5).
        ''' </summary>
        Friend Sub UpdateCircularAnalysisSection(ByRef td As TunnelSection)

            If td.Radius > 0 Then

                'Create Mesh
                Dim Ls As New List(Of PolySection)

                Dim l1 As New PolySection

                Dim numofsegments As Integer = 70

                'Create the neccessary nodes
                For i = 0 To numofsegments - 1

                    l1.Segment.Nodes.Add(New MeshNode(i, td.Radius * Math.Cos(Math.PI / 2 - CDbl(i) / numofsegments * Math.PI * 2), -td.Radius * Math.Sin(Math.PI / 2 - CDbl(i) / numofsegments * Math.PI * 2), 0))
                Next

                'Last node
                l1.Segment.Nodes.Add(New MeshNode(0, td.Radius * Math.Cos(Math.PI / 2), -td.Radius * Math.Sin(Math.PI / 2), 0))

                ' The "initial" record is added only when HAS_INITIAL_PROP is True, and the
                ' "final" record is always added.
                If td.HAS_INITIAL_PROP Then

                    l1.Items.Add(New ElementRecord2("initial", td.LiningId_Initial))
                    Ls.Add(l1)

                End If

                l1.Items.Add(New ElementRecord2("final", td.LiningId_final))

                Ls.Add(l1)

                ' Geometry is replaced rather than appended to, so repeated calls rebuild the
                ' polyline, sections and areas from empty.
                td.Geometry = New genericTunnelSection
                td.Geometry.Lmax = td.Radius
                td.Geometry.ExternalPolyline.pointlist.Add(New userSegment(td.Radius, 0))

                td.Geometry.ExternalPolyline.pointlist.Add(New userSegment(-td.Radius, 0, td.Radius, 0, 0))

                td.Geometry.ExternalPolyline.pointlist.Add(New userSegment(td.Radius, 0, td.Radius, 0, 0))

                td.Geometry.ExternalSections = Ls

                ' The seal line repeats the same 71-node ring. It is stored both in Areas and,
                ' through copyme, as ExternalSegment.
                Dim SealLine As New HelixPile.MeshPolySegment
                'Create the neccessary nodes
                For i = 0 To numofsegments - 1
                    SealLine.Nodes.Add(New MeshNode(i, td.Radius * Math.Cos(Math.PI / 2 - CDbl(i) / numofsegments * Math.PI * 2), -td.Radius * Math.Sin(Math.PI / 2 - CDbl(i) / numofsegments * Math.PI * 2), 0))
                Next

                'Last node
                SealLine.Nodes.Add(New MeshNode(0, td.Radius * Math.Cos(Math.PI / 2), -td.Radius * Math.Sin(Math.PI / 2), 0))

                td.Geometry.Areas.Add(SealLine)
                td.Geometry.ExternalSegment = SealLine.copyme

            End If
        End Sub

        ''' <summary>
        ''' The counter is incremented before use, so a counter at 4 returns "ID5".
        ''' </summary>
        Shared Function GetNextTag() As String

            NextTagNumber += 1
            Return "ID" & NextTagNumber

        End Function

        ''' <summary>
        ''' Copies the fields, the filler and the geometry into a section created without a new tag.
        ''' The tag is copied only when cb is True, and otherwise stays unset.
        ''' </summary>
        Public Function Clone(cb As Boolean) As TunnelSection

            Dim ba As New TunnelSection(False)
            ba.Name = Me.Name
            ba.SHAPE_TYPE = Me.SHAPE_TYPE
            ba.HAS_INITIAL_PROP = Me.HAS_INITIAL_PROP
            ba.HAS_hor_base = Me.HAS_hor_base
            If cb Then
                ba.Tag = Me.Tag
            End If
            ba.Radius = Me.Radius
            ba.Width = Me.Width
            ba.Height = Me.Height
            ba.RadiusHorizontal = Me.RadiusHorizontal
            ba.RadiusVertical = Me.RadiusVertical

            ba.LiningId_Initial = Me.LiningId_Initial
            ba.LiningId_final = Me.LiningId_final
            ba.LiningId_base = Me.LiningId_base
            ba.LiningId_roof = Me.LiningId_roof
            ba.LiningId_wall = Me.LiningId_wall

            ba.Permeability = Me.Permeability
            ba.HasTunnelFiller = Me.HasTunnelFiller

            ba.TunnelFiller = Me.TunnelFiller.Clone()

            ba.Geometry = CType(Me.Geometry.copyme, genericTunnelSection)

            Return ba

        End Function

        ''' <summary>
        ''' Serialises the list with three-space indentation and returns the resulting text. Any
        ''' exception during writing returns an empty string instead.
        ''' </summary>
        Public Shared Function writeSectionsToXMLString(ByRef TunnelSectionList As List(Of TunnelSection)) As String
            Dim ret As String

            Dim stringBuilder As New System.Text.StringBuilder

            Try

                Dim xmlSettings As New Xml.XmlWriterSettings()
                xmlSettings.Indent = True
                xmlSettings.IndentChars = "   "

                xmlSettings.Encoding = New System.Text.UTF8Encoding()

                Dim xWriter As Xml.XmlWriter = Xml.XmlWriter.Create(stringBuilder, xmlSettings)


                TunnelSection.WriteListToXML(xWriter, TunnelSectionList)

                xWriter.Flush()
                xWriter.Close()

            Catch ex As Exception

                ret = ""
                Return ret


            End Try


            ret = stringBuilder.ToString

            Return ret
        End Function
        ''' <summary>
        ''' Clears secList and then adds one section for each TunnelTubeSection child of the root
        ''' TunnelSectionList element, ignoring other children. It returns False on any exception,
        ''' in which case secList may hold the sections read before the failure.
        ''' </summary>
        Public Shared Function readXMLString(ByRef xmlstring As String, ByRef secList As List(Of TunnelSection)) As Boolean

            secList.Clear()


            Try


                Dim r As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(xmlstring))

                Dim xmlDoc As New Xml.XmlDocument()

                xmlDoc.Load(r)

                Dim nodeList = xmlDoc.SelectNodes("/TunnelSectionList")

                For Each node As System.Xml.XmlNode In nodeList
                    Dim NodeName As String = node.LocalName
                    Select Case NodeName
                        Case "TunnelSectionList"

                            For Each subNode As System.Xml.XmlNode In node.ChildNodes

                                Dim subnodename As String = subNode.LocalName
                                Select Case subnodename

                                    Case "TunnelTubeSection"

                                        Dim secstr As New TunnelSection(False)
                                        secstr.ReadFromXML(subNode.ChildNodes)

                                        secList.Add(secstr)


                                End Select

                            Next

                    End Select

                Next

                r.Close()

            Catch ex As Exception

                Return False

            End Try

            Return True

        End Function

        ''' <summary>
        ''' Writes one TunnelTubeSection element carrying the given ID. The geometry is nested under
        ''' the same ID, and the filler is written only when it is not Nothing.
        ''' </summary>
        Sub WriteToXML(ByRef v As Xml.XmlWriter, ByRef ID As String)

            v.WriteStartElement("TunnelTubeSection")
            v.WriteAttributeString("ID", ID)

            v.WriteElementString("Name", Me.Name)
            v.WriteElementString("SHAPE_TYPE", Me.SHAPE_TYPE)
            v.WriteElementString("Tag", Me.Tag)

            v.WriteElementString("r", Me.Radius)
            v.WriteElementString("b", Me.Width)
            v.WriteElementString("H", Me.Height)
            v.WriteElementString("rH", Me.RadiusHorizontal)
            v.WriteElementString("rV", Me.RadiusVertical)


            v.WriteElementString("has_prop_Initial", Me.HAS_INITIAL_PROP)
            v.WriteElementString("has_hor_base", Me.HAS_hor_base)

            v.WriteElementString("LiningID_base", Me.LiningId_base)
            v.WriteElementString("LiningID_final", Me.LiningId_final)
            v.WriteElementString("LiningID_Initial", Me.LiningId_Initial)
            v.WriteElementString("LiningID_roof", Me.LiningId_roof)
            v.WriteElementString("LiningID_wall", Me.LiningId_wall)

            ' The shared tag counter is written with every section, not just once per list.
            v.WriteElementString("nexttag", NextTagNumber)
            v.WriteElementString("TunnelPermeability", Me.Permeability)

            v.WriteElementString("HasTunnelFiller", Me.HasTunnelFiller)

            Me.Geometry.WriteToXML(v, ID)

            If Me.TunnelFiller IsNot Nothing Then
                Me.TunnelFiller.WriteToXML(v, "TunnelTubeSection_Filler", "desc")
            End If

            v.WriteEndElement()


        End Sub


        Public HAS_INITIAL_PROP As Boolean = False
        Public HAS_hor_base As Boolean = False

        ''' <summary>
        ''' SHAPE_TYPE holds one of the Shape constants below, from 0 to 4.
        ''' </summary>
        Public SHAPE_TYPE As Integer

        Public Const ShapeNone As Integer = 0
        Public Const ShapeCircular As Integer = 1
        Public Const ShapeHorseshoe As Integer = 2
        Public Const ShapeRectangular As Integer = 3
        Public Const ShapeEgg As Integer = 4

        Public Radius As Double
        Public Width As Double
        Public Height As Double
        Public RadiusHorizontal As Double
        Public RadiusVertical As Double

        Public LiningId_Initial As Integer 'initial (full lining before removal of TBM)/ temp support
        Public LiningId_final As Integer

        Public LiningId_roof As Integer 'roof section
        Public LiningId_wall As Integer 'wall section
        Public LiningId_base As Integer 'base section

        Public Const ConstantZero As Integer = 0
        Public Const ModeCustom As Integer = 1

        Public Depth As Double

        Public Name As String
        Public Tag As String


        ''' <summary>
        ''' Geometry and TunnelFiller start as new objects, so Clone and WriteToXML can call into
        ''' them on a freshly constructed section.
        ''' </summary>
        Public Permeability As Double = BinaryResources.GetDouble(795)
        Public Geometry As genericTunnelSection = New genericTunnelSection

        Public HasTunnelFiller As Boolean
        Public TunnelFiller As FillerSettings = New FillerSettings


    End Class

End Module
