' Restores a Waler's settings from a list of XML nodes. Each node's local name is matched against
' known element names, and the node's text is assigned to the matching member, while nested data
' (connections, segments, components, loading patterns, end points and number lists) is handed to
' helper readers. Nodes are read in document order, so a repeated scalar element leaves its last
' value, while each HYDlocationData or SegmentData element appends a new entry. Names that match
' no case are skipped silently, and after the loop the loading index is raised to at least 1.
Imports XmlStore

Partial Module WalerAnalysis
    Partial Public Class Waler
        'Method
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)


            ' Matching uses LocalName, so a namespace prefix on an element does not change which
            ' case it reaches.
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "N"
                        Name = nd.InnerText
                    Case "WalerIndex"
                        ' Plain InnerText assignments rely on implicit conversion to each member's
                        ' type, so text that cannot convert throws and stops reading the remaining
                        ' nodes.
                        WP_Index = nd.InnerText
                    Case "StrutIndex"
                        SP_Index = nd.InnerText
                    Case "WaleIndex"
                        WS_Index = nd.InnerText
                    Case "WaleLoadingIndex"
                        WL_Index = nd.InnerText
                    Case "WalerSectionType"
                        WalerSectionType = nd.InnerText
                    Case "IsCapBeam"
                        IsCapBeam = nd.InnerText
                    Case "HYDlocationData"
                        ' The connection starts as Nothing, and whatever the variable holds after
                        ' the helper call is appended, so each HYDlocationData element adds
                        ' exactly one entry to Connections.
                        Dim _HYDlocationData As HydWaleInsertArgs = Nothing
                        ReadHYDwaleLocationDataToXML(nd.ChildNodes, _HYDlocationData)
                        Connections.Add(_HYDlocationData)
                    Case "SegmentData"
                        ' A new segment is created for each element, so appended segments never
                        ' share one instance.
                        Dim newSeg As New HydSegment
                        ReadHYDsegToXML(nd.ChildNodes, newSeg)
                        Segments.Add(newSeg)
                    Case "HYDCOMP"
                        HydComponent.ReadXMLlist(nd.ChildNodes, HYDcomponents)
                    Case "UseWallSegment"
                        UseWallSegment = nd.InnerText
                    Case "Z"
                        Elevation = nd.InnerText
                    Case "AutoZ"
                        AutoZ = nd.InnerText
                    Case "StartPTS"
                        ' StartPT and EndPT are read in place rather than replaced, so both must
                        ' already exist; the node index and VAR elements below write single
                        ' members of these same objects.
                        StartPT.ReadXML(nd.ChildNodes)
                    Case "EndPTS"
                        EndPT.ReadXML(nd.ChildNodes)
                    Case "StartFactoredNodeIndex"
                        ' CInt throws on non-numeric text and rounds fractional text to the
                        ' nearest even integer, so "2.5" gives 2 and "3.5" gives 4.
                        StartPT.NodeIndex = CInt(nd.InnerText)
                    Case "EndFactoredNodeIndex"
                        EndPT.NodeIndex = CInt(nd.InnerText)
                    ' Suffix 1 feeds the start restraint members and suffix 2 the end ones; RP2 is
                    ' stored in a member of that same name.
                    Case "RM1" : StartRestraintMode = CInt(nd.InnerText)
                    Case "RV1" : StartRestraintValue = CInt(nd.InnerText)
                    Case "RP1" : StartRestraintPosition = CInt(nd.InnerText)
                    Case "RM2" : EndRestraintMode = CInt(nd.InnerText)
                    Case "RV2" : EndRestraintValue = CInt(nd.InnerText)
                    Case "RP2" : RP2 = CInt(nd.InnerText)
                    Case "Start_Is_VAR" : StartPT.IsVAR = nd.InnerText
                    Case "End_Is_VAR" : EndPT.IsVAR = nd.InnerText
                    Case "UserActive" : UserActive = nd.InnerText
                    Case "IsActive"
                        ' This reader gets the whole element rather than its children, as do MC_L,
                        ' XSTART and XEND.
                        XmlStore.ReadBooleanArrayFromXML(nd, IsActive)
                    Case "nNodes"
                        nNodes = nd.InnerText
                    Case "StartTowaleWallIndexPoint"
                        StartWalerIndex = nd.InnerText
                    Case "EndTowaleWallIndexPoint"
                        EndWalerIndex = nd.InnerText
                    Case "StartTowaleWallTagPoint"
                        StartWalerTag = nd.InnerText
                    Case "EndToWallTagPoint"
                        EndWalerTag = nd.InnerText
                    Case "UseLoadingPatters"
                        UseLoadingPatters = nd.InnerText
                    Case "LoadingPatterns"
                        ' Loading patterns are filled from the element's children into the
                        ' existing LoadingPatterns collection instead of by text assignment.
                        ReadWaleLoadingPatternsXML(nd.ChildNodes, LoadingPatterns)
                    Case "VerticalSpacingOption"
                        VerticalSpacingOption = nd.InnerText
                    Case "VerticalSpacingUser"
                        VerticalSpacingUser = nd.InnerText
                    Case "LpinOffsetStart"
                        LpinOffsetStart = nd.InnerText
                    Case "LpinOffsetEnd"
                        LpinOffsetEnd = nd.InnerText
                    Case "MC_L"
                        ReadDoubleListFromXML(nd, LocationList)
                    Case "EndJointUseMainType"
                        EndJointUseMainType = nd.InnerText
                    Case "FrictionReductionMode"
                        FrictionReductionMode = nd.InnerText
                    Case "deltaInterface"
                        deltaInterface = nd.InnerText
                    Case "LoadAnalysisMode"
                        LoadAnalysisMode = nd.InnerText
                    Case "ConnectToBracingLine"
                        ConnectToBracingLine = nd.InnerText
                    Case "ConnectedBracingLineTag"
                        ConnectedBracingLineTag = nd.InnerText
                    Case "XSTART"
                        ReadNodeFromXML(nd, X_START)
                    Case "XEND"
                        ReadNodeFromXML(nd, X_END)
                    Case "Tag"
                        Tag = nd.InnerText
                    Case "UseCustomAngle"
                        UseCustomAngle = nd.InnerText
                    Case "CustomAngle"
                        CustomAngle = nd.InnerText
                    Case "ConnectionTypeToStartWaler"
                        ConnectionTypeToStartWaler = nd.InnerText
                    Case "ConnectionTypeToEndWaler"
                        ConnectionTypeToEndWaler = nd.InnerText
                    Case "StartFixPointType"
                        StartFixPointType = nd.InnerText
                    Case "EndFixPointType"
                        EndFixPointType = nd.InnerText
                    ' These one-line cases follow the same rule as above, one element name per
                    ' member, with the text converted on assignment.
                    Case "EndConnectionIsLoadedFromPreviousWaler" : EndConnectionIsLoadedFromPreviousWaler = nd.InnerText
                    Case "StartConnectionIsLoadedFromPreviousWaler" : StartConnectionIsLoadedFromPreviousWaler = nd.InnerText

                    Case "ExtendEndToWalerTag" : ExtendEndToWalerTag = nd.InnerText
                    Case "ExtendStartToWalerTag" : ExtendStartToWalerTag = nd.InnerText
                    Case "ExtendWalerEndType" : ExtendWalerEndType = nd.InnerText
                    Case "ExtendWalerStartType" : ExtendWalerStartType = nd.InnerText
                    Case "StrutPositionAnalysis" : StrutPositionAnalysis = nd.InnerText
                    Case "ConnectionStartIsFixed" : ConnectionStartIsFixed = nd.InnerText
                    Case "ConnectionEndIsFixed" : ConnectionEndIsFixed = nd.InnerText
                    Case "OffsetFromWallType" : OffsetFromWallType = nd.InnerText
                    ' The offset value is read independently of OffsetFromWallType, so the order
                    ' of these two elements in the file does not matter.
                    Case "OffsetFromWall" : OffsetFromWall = nd.InnerText
                End Select

            Next

            ' Runs after every node is read, so a stored 0 or -3 becomes 1 while 2 stays 2. If the
            ' element is absent, the member keeps its prior value and is raised only when that
            ' value is below 1. There is no upper bound check.
            If WL_Index < 1 Then WL_Index = 1


        End Sub
    End Class


End Module
