Imports System.Xml

Partial Friend Module WalerAnalysis

    Partial Public Class Waler

        '20140316 增加 鋼構件設定

        Public Sub WriteHYDsegToXML(ByRef w As XmlWriter, ByRef NodeName As String, ByRef pname As String, ByRef seg As HydSegment)
            ' Writes the segment as one element named NodeName whose attribute carries pname, with
            ' its fields as child elements. ReadHYDsegToXML matches children by element name, so
            ' the child order here is not what the reader depends on.
            w.WriteStartElement(NodeName)
            w.WriteAttributeString("", pname)

            w.WriteElementString("", seg.Type)
            w.WriteElementString("", seg.LeftLength)
            w.WriteElementString("", seg.RightLength)

            ' Start and end nodes are written by XmlStore. On reading, the matching child element
            ' itself, not its text, goes to XmlStore.ReadNodeFromXML to fill seg.NodeStart and
            ' seg.NodeEnd.
            XmlStore.WriteNode3ToXML(w, seg.NodeStart, "", "")
            XmlStore.WriteNode3ToXML(w, seg.NodeEnd, "", "")
            w.WriteElementString("", seg.JointStart_Free)
            w.WriteElementString("", seg.JointEnd_Free)

            ' Closing here keeps the segment self-contained, so the caller can write sibling
            ' elements next.
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of one segment element. Each child is matched by LocalName, so
        ''' document order does not matter and unmatched children are skipped. Because seg is not
        ''' reset first, a field with no matching child keeps whatever seg already held. Text is
        ''' assigned straight from InnerText; for non-string fields this relies on VB implicit
        ''' conversion, which throws if the text cannot be converted.
        ''' </summary>
        Public Sub ReadHYDsegToXML(ByRef nod As XmlNodeList, ByRef seg As HydSegment)
            For Each So As XmlNode In nod
                Select Case So.LocalName
                    Case ""
                        seg.Type = So.InnerText
                    Case ""
                        seg.LeftLength = So.InnerText
                    Case ""
                        seg.RightLength = So.InnerText
                    Case ""
                        ' Node children are passed whole rather than through InnerText, because a
                        ' node is stored through XmlStore's own writer rather than as a single
                        ' text value.
                        XmlStore.ReadNodeFromXML(So, seg.NodeStart)
                    Case ""
                        XmlStore.ReadNodeFromXML(So, seg.NodeEnd)
                    Case ""
                        seg.JointStart_Free = So.InnerText
                    Case ""
                        seg.JointEnd_Free = So.InnerText

                End Select
            Next
        End Sub


        ''' <summary>
        ''' Wraps the whole list in one element and writes each pattern as a child through
        ''' WriteWaleLoadingPatternToXML. The Integer counter is passed where a String name is
        ''' expected, so each child's attribute holds its zero-based position: three patterns get 0,
        ''' 1 and 2. ReadWaleLoadingPatternsXML never reads that attribute and rebuilds the list in
        ''' document order.
        ''' </summary>
        Public Shared Sub WriteWaleLoadingPatternsToXML(ByRef w As XmlWriter, ByRef NodeName As String, ByRef pname As String, ByRef LoadingPatterns As List(Of LoadingPattern))
            w.WriteStartElement(NodeName)
            w.WriteAttributeString("", pname)

            Dim scount As Integer = -1
            For Each p As LoadingPattern In LoadingPatterns
                scount += 1
                WriteWaleLoadingPatternToXML(w, "", scount, p)
            Next

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the target first, so loading replaces the list rather than appending to it. Each
        ''' matching child gets a fresh LoadingPattern filled from its own child nodes. Children
        ''' with other names are ignored, and an empty node list leaves the list empty.
        ''' </summary>
        Public Shared Sub ReadWaleLoadingPatternsXML(ByRef nods As XmlNodeList, ByRef LoadingPatterns As List(Of LoadingPattern))
            LoadingPatterns.Clear()

            For Each Nod As XmlNode In nods
                Select Case Nod.LocalName
                    Case ""
                        Dim wp As New LoadingPattern
                        ReadWaleLoadingPatternXML(Nod.ChildNodes, wp)
                        LoadingPatterns.Add(wp)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Writes the four pattern fields as child elements. The reader matches them by name, so a
        ''' new field also needs a matching Case in ReadWaleLoadingPatternXML.
        ''' </summary>
        Public Shared Sub WriteWaleLoadingPatternToXML(ByRef w As XmlWriter, ByRef NodeName As String, ByRef pname As String, ByRef p As LoadingPattern)
            w.WriteStartElement(NodeName)
            w.WriteAttributeString("", pname)

            w.WriteElementString("", p.DSindex)
            w.WriteElementString("", p.PatternIndex)
            w.WriteElementString("", p.Elevation1)
            w.WriteElementString("", p.Elevation2)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Fills p from the children of one pattern element, matched by name. p is not reset, so a
        ''' missing child leaves that field unchanged.
        ''' </summary>
        Public Shared Sub ReadWaleLoadingPatternXML(ByRef nod As XmlNodeList, ByRef p As LoadingPattern)

            For Each So As XmlNode In nod '列舉子類別
                Select Case So.LocalName
                    Case ""
                        p.DSindex = So.InnerText
                    Case ""
                        p.PatternIndex = So.InnerText
                    Case ""
                        p.Elevation1 = So.InnerText
                    Case ""
                        p.Elevation2 = So.InnerText
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Copies this waler's settings into WS2. With OptionCopyTag True, WS2 is always replaced
        ''' by a new Waler(False, P3) that takes this Tag, and because WS2 is ByRef the caller's
        ''' variable ends up pointing at it. Otherwise an existing WS2 is reused, created with
        ''' Waler(True, P3) only when Nothing, and keeps its own Tag. Lists in WS2 are cleared and
        ''' refilled, so the copy replaces them rather than merging.
        ''' </summary>
        Public Sub CopyTo(ByRef WS2 As Waler, ByVal OptionCopyTag As Boolean, ByRef P3 As CountryLookup.ProjectModel)
            If Tag = "" Then
                Tag = ""
            End If
            If OptionCopyTag = True Then
                WS2 = New Waler(False, P3)
                WS2.Tag = Tag
            Else
                If WS2 Is Nothing Then
                    WS2 = New Waler(True, P3)
                End If
            End If
            Dim K As Integer

            Dim ub As Integer
            ' GetUpperBound on an unallocated array throws, so the exception is turned into -1 to
            ' mean no stage flags.
            Try
                ub = IsActive.GetUpperBound(0)

            Catch ex As Exception
                ub = -1
            End Try
            ' With flags present, WS2's array is resized to the same bound and filled: four source
            ' flags give ub 3 and WS2.IsActive(0..3). With none, WS2 still gets a one-element
            ' array, and ReDim Preserve keeps any first value a reused WS2 already had.
            If ub >= 0 Then
                ReDim Preserve WS2.IsActive(ub)

                For K = 0 To ub
                    WS2.IsActive(K) = IsActive(K)
                Next
            Else
                ReDim Preserve WS2.IsActive(0)
            End If


            WS2.Name = Name
            WS2.WP_Index = WP_Index
            WS2.SP_Index = SP_Index
            WS2.WS_Index = WS_Index
            WS2.ConnectionTypeToEndWaler = ConnectionTypeToEndWaler
            WS2.ConnectionTypeToStartWaler = ConnectionTypeToStartWaler

            WS2.WL_Index = WL_Index
            WS2.UseWallSegment = UseWallSegment
            WS2.Elevation = Elevation
            WS2.AutoZ = AutoZ

            ' Points are assigned through clone, so WS2 receives the objects clone returns rather
            ' than this waler's own references.
            WS2.StartPT = StartPT.clone
            WS2.EndPT = EndPT.clone

            WS2.StartRestraintMode = StartRestraintMode
            WS2.StartRestraintValue = StartRestraintValue
            WS2.StartRestraintPosition = StartRestraintPosition
            WS2.EndRestraintMode = EndRestraintMode
            WS2.EndRestraintValue = EndRestraintValue
            WS2.RP2 = RP2

            WS2.UserActive = UserActive
            WS2.nNodes = nNodes
            WS2.StartWalerIndex = StartWalerIndex
            WS2.EndWalerIndex = EndWalerIndex
            WS2.StartWalerTag = StartWalerTag
            WS2.EndWalerTag = EndWalerTag
            WS2.LoadAnalysisMode = LoadAnalysisMode
            WS2.VerticalSpacingOption = VerticalSpacingOption
            WS2.VerticalSpacingUser = VerticalSpacingUser
            WS2.LpinOffsetStart = LpinOffsetStart
            WS2.LpinOffsetEnd = LpinOffsetEnd

            WS2.UseLoadingPatters = UseLoadingPatters
            ' Patterns are rebuilt field by field into new LoadingPattern objects, so editing a
            ' pattern on the copy does not touch this waler's list. A Nothing source list leaves
            ' WS2 with an empty list.
            WS2.LoadingPatterns.Clear()
            If LoadingPatterns IsNot Nothing Then
                ub = LoadingPatterns.Count - 1
                For Each p As LoadingPattern In LoadingPatterns
                    Dim np As New LoadingPattern
                    np.DSindex = p.DSindex
                    np.Elevation1 = p.Elevation1
                    np.Elevation2 = p.Elevation2
                    np.PatternIndex = p.PatternIndex
                    WS2.LoadingPatterns.Add(np)
                Next
            End If
            WS2.WalerSectionType = WalerSectionType
            WS2.IsCapBeam = IsCapBeam
            ' Components go through clone one by one, keeping their order.
            WS2.HYDcomponents.Clear()
            For Each c As HydComponent In HYDcomponents
                WS2.HYDcomponents.Add(c.clone())
            Next


            WS2.EndJointUseMainType = EndJointUseMainType
            WS2.FrictionReductionMode = FrictionReductionMode
            WS2.deltaInterface = deltaInterface

            ' The location values are appended into WS2's own list after clearing it, so the two
            ' walers keep separate lists.
            WS2.LocationList.Clear()
            If LocationList IsNot Nothing Then
                WS2.LocationList.AddRange(LocationList)
            End If


            WS2.ConnectToBracingLine = ConnectToBracingLine
            WS2.ConnectedBracingLineTag = ConnectedBracingLineTag

            GeometryHelpers.Copy_Node3D(Me.X_END, WS2.X_END)
            GeometryHelpers.Copy_Node3D(Me.X_START, WS2.X_START)
            WS2.UseCustomAngle = UseCustomAngle
            WS2.CustomAngle = CustomAngle


            WS2.StartFixPointType = StartFixPointType
            WS2.EndFixPointType = EndFixPointType
            WS2.EndConnectionIsLoadedFromPreviousWaler = EndConnectionIsLoadedFromPreviousWaler
            WS2.StartConnectionIsLoadedFromPreviousWaler = StartConnectionIsLoadedFromPreviousWaler
            WS2.ExtendEndToWalerTag = ExtendEndToWalerTag
            WS2.ExtendStartToWalerTag = ExtendStartToWalerTag
            WS2.ExtendWalerEndType = ExtendWalerEndType
            WS2.ExtendWalerStartType = ExtendWalerStartType
            WS2.StrutPositionAnalysis = StrutPositionAnalysis
            WS2.ConnectionStartIsFixed = ConnectionStartIsFixed
            WS2.ConnectionEndIsFixed = ConnectionEndIsFixed

            WS2.OffsetFromWallType = OffsetFromWallType
            WS2.OffsetFromWall = OffsetFromWall


        End Sub





        ''' <summary>
        ''' Returns a new list with one copy per source waler, in source order; an empty source
        ''' gives an empty list. With OptionCopyTag True, CopyTo assigns a fresh Waler(False, P3) to
        ''' np through ByRef. The object added is therefore that one, carrying the source's Tag, and
        ''' the instance built just before is replaced.
        ''' </summary>
        Public Shared Function CloneList(ByRef Source As List(Of Waler), ByRef P3 As CountryLookup.ProjectModel) As List(Of Waler)
            Dim dest As New List(Of Waler)
            For Each p As Waler In Source
                Dim np As New Waler(False, P3)
                p.CopyTo(np, True, P3)

                dest.Add(np)
            Next
            Return dest
        End Function

        ''' <summary>
        ''' Builds the waler's record for the saved project text that FromString parses back. The
        ''' first group of fields is joined by sep, and later groups each end with vbCrLf. Each
        ''' block after the stage flags is written only when pversion reaches a threshold read from
        ''' BinaryResources, so text for an older version leaves out newer fields. FromString checks
        ''' the same thresholds at the same points.
        ''' </summary>
        Public Function ToString(ByVal sep As String, ByRef pversion As Double) As String
            Dim str As String
            str = Name & sep & Elevation _
            & sep & UseWallSegment _
            & sep & SP_Index _
            & sep & WL_Index _
            & sep & WP_Index _
            & sep & WS_Index _
            & sep

            ' Start and end points are written by node id; FromString reads them back into
            ' StartPT.NodeIndex and EndPT.NodeIndex.
            str = str & AutoZ & sep & StartNodeId() & sep & EndNodeId() & sep

            '增加軸力剪力彎曲荷重
            str = str & StartRestraintMode & sep & EndRestraintMode & sep & StartRestraintPosition & sep & StartRestraintValue & sep & EndRestraintValue & vbCrLf

            ' UserActive gets a line of its own, ahead of the stage flags.
            str = str & UserActive & vbCrLf
            Dim ub As Integer
            Try
                ub = IsActive.GetUpperBound(0)
            Catch ex As Exception
                ub = -1
            End Try
            ' The upper bound, not the count, is written before the flags. Three flags give 2 and
            ' no array gives -1, and FromString loops from 0 to that value.
            str = str & ub & vbCrLf
            If ub >= 0 Then
                For K = 0 To ub
                    str = str & IsActive(K) & vbCrLf
                Next
            End If

            If pversion >= BinaryResources.GetDouble(410) Then
                str = str & StartWalerIndex & sep & EndWalerIndex & vbCrLf
            End If

            If pversion >= BinaryResources.GetDouble(411) Then
                str = str & UseLoadingPatters & vbCrLf

                ' A missing list is written as -1, the same as an empty one, so the reader adds no
                ' patterns.
                ub = -1
                If LoadingPatterns IsNot Nothing Then
                    ub = LoadingPatterns.Count - 1
                End If
                str = str & ub & vbCrLf

                If ub >= 0 Then
                    For K = 0 To ub
                        ' One line per pattern in the order DSindex, Elevation1, Elevation2,
                        ' PatternIndex, the order FromString reads them. This differs from the XML
                        ' writer's order, which matters only here because XML fields are matched
                        ' by name.
                        str = str & LoadingPatterns(K).DSindex & sep & LoadingPatterns(K).Elevation1 & sep & LoadingPatterns(K).Elevation2 & sep & LoadingPatterns(K).PatternIndex & vbCrLf
                    Next
                End If
            End If

            If pversion >= BinaryResources.GetDouble(412) Then
                '使用者定義標準圍囹
                str = str & VerticalSpacingOption & sep & VerticalSpacingUser & vbCrLf

            End If
            If pversion >= BinaryResources.GetDouble(413) Then
                ' The section type goes out as its stored value; FromString also accepts two named
                ' forms for this field.
                str = str & WalerSectionType & vbCrLf
                Dim HYDcomponents_ub As Integer = -1
                If HYDcomponents IsNot Nothing Then
                    HYDcomponents_ub = HYDcomponents.Count - 1
                End If
                ' Written as an upper bound like the pattern count, with -1 for no components.
                str = str & HYDcomponents_ub & vbCrLf

                If HYDcomponents_ub >= 0 Then
                    For K = 0 To HYDcomponents_ub
                        ' Each component appends its own text, which HydComponent.FromString must
                        ' consume exactly so the position stays aligned for the fields after it.
                        str = str & HYDcomponents(K).ToString(pversion, sep)
                    Next
                End If


            End If
            If pversion >= BinaryResources.GetDouble(414) Then
                str = str & LpinOffsetEnd & sep & LpinOffsetStart & vbCrLf
            End If
            If pversion >= BinaryResources.GetDouble(415) Then
                str = str & EndJointUseMainType & vbCrLf
            End If
            If pversion >= BinaryResources.GetDouble(416) Then
                str = str & IsCapBeam & vbCrLf
            End If
            If pversion >= BinaryResources.GetDouble(417) Then
                ' Unlike the other lists, the location list is written as its count rather than an
                ' upper bound, so two locations give 2, and FromString reads it as a count.
                ' LocationList must not be Nothing here, since Count is read without a check.
                str = str & LocationList.Count & vbCrLf
                If LocationList.Count > 0 Then
                    For K = 0 To LocationList.Count - 1
                        str = str & LocationList(K) & vbCrLf
                    Next
                End If
            End If

            '圍囹摩擦消減
            If pversion >= BinaryResources.GetDouble(402) Then '增加強度折減選項
                ' This block sits after the 417 block even though its threshold is lower. Position
                ' in the text is fixed by write order, not by threshold value, so FromString reads
                ' it at this same point.
                str = str & FrictionReductionMode & sep & deltaInterface & vbCrLf
            End If

            If pversion >= BinaryResources.GetDouble(418) Then
                str = str & LoadAnalysisMode & vbCrLf
            End If

            If pversion >= BinaryResources.GetDouble(419) Then
                str = str & ConnectToBracingLine & vbCrLf
                If ConnectedBracingLineTag = "" Then
                    ConnectedBracingLineTag = ""
                End If
                str = str & ConnectedBracingLineTag & vbCrLf
            End If

            ' Tag is likewise placed by write order rather than threshold. For versions below this
            ' threshold, FromString generates a tag instead of reading one.
            If pversion >= BinaryResources.GetDouble(385) Then
                If Tag = "" Then
                    Tag = ""
                End If
                str = str & Tag & vbCrLf
            End If

            ' Rotation settings: the flag and the angle share one line, separated by sep.
            If pversion >= BinaryResources.GetDouble(396) Then
                '圍囹旋轉
                str = str & UseCustomAngle & sep & CustomAngle & vbCrLf
            End If

            If pversion >= BinaryResources.GetDouble(420) Then
                ' Connection types are written start first, then end, the order FromString assigns
                ' them.
                str = str & ConnectionTypeToStartWaler & sep & ConnectionTypeToEndWaler & vbCrLf
            End If
            If pversion >= BinaryResources.GetDouble(421) Then
                '斷面加勁類別
                str = str & StartFixPointType & sep & EndFixPointType & vbCrLf
            End If

            Return str
        End Function

    End Class


End Module
