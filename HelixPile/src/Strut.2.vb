Partial Module StrutHelpers
    Partial Public Class Strut
        Public Name As String
        Public IsConcrete As Boolean
        Public WL1_TAG As String
        Public WL2_TAG As String
        Public UserActive As Boolean
        Public GenMultiple As Boolean
        Public Spacing As Double
        ''' <summary>
        ''' Value of GENERALTYPE that ToString writes as the mainwall flag, and that FromString
        ''' restores from that flag when a record has no GENERALTYPE field.
        ''' </summary>
        Public Const TypeOne As Integer = 1
        Public Const ConnectionTypeG As Integer = 3

        ''' <summary>
        ''' Builds the text record that FromString reads back, so both must keep the same field
        ''' order. The first five lines are always written. Later sections are added only when
        ''' version reaches their threshold: section type 400, hydraulic components 401, length
        ''' points 402, tag 385, plate tags 6, connection fields 403.
        ''' </summary>
        Public Overloads Function ToString(ByVal vsep As String, ByRef version As Double) As String
            Dim s As String = Nothing
            Dim i As Integer
            ' True only for TypeOne. FromString turns it back into GENERALTYPE when the record has
            ' no GENERALTYPE field.
            Dim mainwall As Boolean = Nothing
            If GENERALTYPE = TypeOne Then
                mainwall = True
            End If

            s = Me.Name & vsep & Me.SP_Index & vsep & Me.StartNodeIndex & vsep & Me.EndNodeIndex & vsep & Me.IsConcrete & vsep & Me.OFFset1 & vsep & Me.OFFset2 & vsep & Me.UseWaleN1 & vsep & Me.UseWaleN2 & vsep & Me.WL1_Index & vsep & Me.WL2_Index & vbNewLine &
                Me.GenMultiple & vsep & Me.Spacing & vbNewLine & Me.UserActive & vbNewLine &
                mainwall & vsep & Me.AngleZ & vsep & Me.AngleXY & vbNewLine &
            Me.UseCustomL & vsep & Me.Luser & vbNewLine

            If version >= 400 Then
                s = s & Me.StrutSectionType & vbNewLine
            End If

            Dim u As Integer
            ' GetUpperBound throws when IsActive is Nothing. That case is written as -1, and
            ' FromString reads -1 as a one-element array.
            Try
                u = Me.IsActive.GetUpperBound(0)
            Catch
                u = -1
            End Try
            ' The upper bound is written, not the count. An array of five flags writes 4 and then
            ' five flag lines.
            s = s & u & vbNewLine
            If u >= 0 Then
                For i = 0 To u
                    s = s & Me.IsActive(i) & vbNewLine
                Next
            End If


            If version >= 401 Then
                s = s & Me.HYDcomponents.Count & vbNewLine
                If Me.HYDcomponents.Count > 0 Then
                    For i = 0 To Me.HYDcomponents.Count - 1
                        s = s & Me.HYDcomponents(i).ToString(version, vsep)
                    Next
                End If
            End If
            If version >= 402 Then
                ' A count is written here, and FromString subtracts 1 to loop to the last index.
                s = s & Me.LengthPTS.Count & vbNewLine
                If Me.LengthPTS.Count > 0 Then
                    For i = 0 To Me.LengthPTS.Count - 1
                        s = s & Me.LengthPTS(i).ToString(version, vsep)
                    Next
                End If
            End If
            If version >= 385 Then
                ' An empty Tag is replaced on the object itself, so calling ToString can change
                ' the strut.
                If Tag = "" Then Tag = "0"
                s = s & Me.Tag & vbNewLine
            End If

            If version >= 6 Then
                ' Empty plate tags become "-1", the same value FromString assigns to records that
                ' lack them.
                If AttachedEndPlateTag = "" Then AttachedEndPlateTag = "-1"
                If AttachedStartPlateTag = "" Then AttachedStartPlateTag = "-1"
                s = s & Me.AttachedStartPlateTag & vsep & Me.AttachedEndPlateTag & vbNewLine
            End If

            If version >= 403 Then
                s = s & Me.GENERALTYPE & vbNewLine
                s = s & Me.EndConnectionItemTag & vbNewLine
                s = s & Me.OffsetFromEnd & vbNewLine
            End If

            Return s

        End Function

        ''' <summary>
        ''' Parses one record starting at index. On return, index points past the record, so the
        ''' caller can go on reading the next item from the same string. Each field is found with
        ''' IndexOf, converted, and skipped by its length plus the separator. That assumes vsep is
        ''' one character and vbNewLine two: for "A;3;" at index 0, s is "A" and index becomes 2.
        ''' </summary>
        Public Overloads Sub FromString(ByRef strstr As String, ByRef index As Integer, ByRef vsep As String, ByRef ver As Double)
            Dim i As Integer = Nothing
            Dim ind As Integer = strstr.IndexOf(vsep, index)
            Dim s As String = strstr.Substring(index, ind - index)
            Me.Name = s
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.SP_Index = CInt(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.StartNodeIndex = CInt(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.EndNodeIndex = CInt(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.IsConcrete = CBool(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.OFFset1 = CDbl(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.OFFset2 = CDbl(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.UseWaleN1 = CBool(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.UseWaleN2 = CBool(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.WL1_Index = CInt(s)
            index += s.Length + 1
            ' The last field of a line ends at vbNewLine rather than vsep, hence the +2 advance.
            ind = strstr.IndexOf(vbNewLine, index)
            s = strstr.Substring(index, ind - index)
            Me.WL2_Index = CInt(s)
            index += s.Length + 2
            ind = strstr.IndexOf(vsep, index)
            s = strstr.Substring(index, ind - index)
            Me.GenMultiple = CBool(s)
            index += s.Length + 1
            ind = strstr.IndexOf(vbNewLine, index)
            s = strstr.Substring(index, ind - index)
            Me.Spacing = CDbl(s)
            index += s.Length + 2
            ind = strstr.IndexOf(vbNewLine, index)
            s = strstr.Substring(index, ind - index)
            Me.UserActive = CBool(s)
            index += s.Length + 2

            Dim mainwall As Boolean
            ' Records before 404 have no mainwall or angle fields. mainwall then stays False and
            ' both angles are 0.
            If ver >= 404 Then

                ind = strstr.IndexOf(vsep, index)
                s = strstr.Substring(index, ind - index)
                mainwall = CBool(s)
                index += s.Length + 1
                ind = strstr.IndexOf(vsep, index)
                s = strstr.Substring(index, ind - index)
                Me.AngleZ = CDbl(s)
                index += s.Length + 1

                ind = strstr.IndexOf(vbNewLine, index)
                s = strstr.Substring(index, ind - index)
                Me.AngleXY = CDbl(s)
                index += s.Length + 2

            Else
                mainwall = False
                AngleZ = 0
                AngleXY = 0
            End If

            ' Older records get Luser 1 with the custom length switched off.
            If ver >= 405 Then
                ind = strstr.IndexOf(vsep, index)
                s = strstr.Substring(index, ind - index)
                Me.UseCustomL = CBool(s)
                index += s.Length + 1
                ind = strstr.IndexOf(vbNewLine, index)
                s = strstr.Substring(index, ind - index)
                Me.Luser = CDbl(s)
                index += s.Length + 2
            Else
                Luser = 1
                UseCustomL = False
            End If

            ' The section type may be stored as a word or a number. RECTANGULAR gives 1 and
            ' CIRCULAR gives 0 in any letter case. Anything else must convert with CInt or the
            ' parse throws.
            If ver >= 400 Then
                s = UnitConversions.GetTextToCharNew(strstr, index, vbNewLine)
                If s.ToUpper = "RECTANGULAR" Then
                    StrutSectionType = 1
                ElseIf s.ToUpper = "CIRCULAR" Then
                    StrutSectionType = 0
                Else
                    StrutSectionType = CInt(s)
                End If
            End If

            ind = strstr.IndexOf(vbNewLine, index)
            s = strstr.Substring(index, ind - index)
            ' This is the upper bound written by ToString. A value of 2 reads three flag lines,
            ' and -1 leaves a single False flag.
            Dim j As Integer = CInt(s)
            index += s.Length + 2
            If j >= 0 Then
                ReDim Me.IsActive(j)
                For i = 0 To j
                    ind = strstr.IndexOf(vbNewLine, index)
                    s = strstr.Substring(index, ind - index)
                    Me.IsActive(i) = CBool(s)
                    index += s.Length + 2
                Next
            Else
                ReDim Me.IsActive(0)
            End If


            ' Cleared before the version check, so an older record leaves no components from an
            ' earlier state of this object.
            Me.HYDcomponents.Clear()
            If ver >= 401 Then
                j = CInt(UnitConversions.GetTextToCharNew(strstr, index))
                If j >= 1 Then
                    For i = 0 To j - 1
                        Dim newhyd As New HydraulicComponent
                        newhyd.FromString(index, strstr, vsep, ver)
                        Me.HYDcomponents.Add(newhyd)
                    Next
                End If
            End If

            Me.LengthPTS.Clear()
            If ver >= 402 Then
                ' The stored count minus one is the last index. A count of 0 gives -1 and skips
                ' the loop.
                j = CInt(UnitConversions.GetTextToCharNew(strstr, index, vbNewLine) - 1)
                If j >= 0 Then
                    For i = 0 To j
                        Dim newpt As New NodeSupport.Node(False)
                        newpt.FromString(strstr, index, ver, vsep)
                        Me.LengthPTS.Add(newpt)
                    Next
                End If
            End If
            If ver >= 385 Then
                Me.Tag = UnitConversions.GetTextToCharNew(strstr, index, vbNewLine)
            Else
                ' Records before 385 carry no tag, so one is generated from the project's segment
                ' count.
                Me.SetTag(CountryLookup.Project3D.SegmentCount)
            End If

            If ver >= 6 Then
                Me.AttachedStartPlateTag = UnitConversions.GetTextToCharNew(strstr, index, vsep)
                Me.AttachedEndPlateTag = UnitConversions.GetTextToCharNew(strstr, index, vbNewLine)
            Else
                Me.AttachedStartPlateTag = "-1"
                Me.AttachedEndPlateTag = "-1"
            End If


            ' Reset first, so a pre-403 record ends as 0 unless its mainwall flag was True, in
            ' which case it becomes TypeOne.
            Me.GENERALTYPE = 0
            If ver >= 403 Then
                Me.GENERALTYPE = CInt(UnitConversions.GetTextToCharNew(strstr, index, vbNewLine))
                Me.EndConnectionItemTag = UnitConversions.GetTextToCharNew(strstr, index, vbNewLine)
                Me.OffsetFromEnd = CBool(UnitConversions.GetTextToCharNew(strstr, index, vbNewLine))
            ElseIf mainwall = True Then
                Me.GENERALTYPE = TypeOne
            End If

        End Sub

        ''' <summary>
        ''' Multiplies every stored length by unit.L: 2.5 with L 1000 becomes 2500. Spacing and
        ''' offsets are rounded to unit.h decimals only when LengthUnitChange is set. Hydraulic
        ''' lengths are scaled but never rounded. Stage properties and plan nodes convert
        ''' themselves, and Nothing plan nodes are skipped.
        ''' </summary>
        Sub Modify_Units(ByRef unit As UnitConversions.UnitConversion, ByRef LengthUnitChange As Boolean, ByRef tonsUnitChange As Boolean, ByRef PressureUnitChange As Boolean)
            Me.Spacing *= unit.L

            Me.OFFset1 *= unit.L
            Me.OFFset2 *= unit.L
            If LengthUnitChange = True Then
                Me.Spacing = Math.Round(Me.Spacing, unit.h)
                Me.OFFset1 = Math.Round(Me.OFFset1, unit.h)
                Me.OFFset2 = Math.Round(Me.OFFset2, unit.h)
            End If
            If Me.HYDcomponents.Count > 0 Then
                For i As Integer = 0 To Me.HYDcomponents.Count - 1
                    Me.HYDcomponents(i).Length *= unit.L
                    Me.HYDcomponents(i).LengthOut *= unit.L
                    Me.HYDcomponents(i).rangeMax *= unit.L
                    Me.HYDcomponents(i).rangeMin *= unit.L
                Next
            End If

            For Each stag As SoilReinforcement.SupportStage In Me.StageProperties
                stag.ModifyUnits(unit, LengthUnitChange, tonsUnitChange, PressureUnitChange)
            Next

            For Each pt As NodeTools.Node In Me.PlanNodes
                If pt IsNot Nothing Then
                    pt.ModifyUnits(unit.L, False)
                End If
            Next

        End Sub


        ''' <summary>
        ''' Appends a copy of this strut to vSTR. CopyTo with False keeps the new strut's own
        ''' constructor tag, so the copy does not share a tag with this one.
        ''' </summary>
        Public Sub Add_NewStrut3D(ByRef vSTR As List(Of Strut), ByRef LCstart As Integer, ByVal LCend As Integer, ByRef Project As CountryLookup.ProjectModel)
            Dim Sindex As Integer = -1
            'add new Str
            vSTR.Add(New Strut(True, Project))
            Sindex = vSTR.Count - 1
            'copy the attributes of this strut to the new one
            Me.CopyTo(vSTR(Sindex), False)
            'raise isActive
            ReDim vSTR(Sindex).IsActive(LCend)
            For i As Integer = LCstart To LCend
                vSTR(Sindex).IsActive(i) = True 'raise them on this entity as well
            Next
            ' The name uses the 1-based position in vSTR, so the fifth strut is "Str-5".
            vSTR(Sindex).Name = "Str-" & (Sindex + 1)
            Project.SetStrut3DWaleTagsFromIndexes(vSTR(Sindex))
            Project.CheckStrutTagsForDifferentWalerIndex(vSTR(Sindex))

        End Sub

        ''' <summary>
        ''' Same steps as Add_NewStrut3D, but the copy is made a TypeTwo splay ending on EndItemTag.
        ''' The final check covers all struts rather than only the new one.
        ''' </summary>
        Public Sub Add_NewStrutSplay3D(ByRef vSTR As List(Of Strut), ByRef LCstart As Integer, ByVal LCend As Integer, ByRef EndItemTag As String, ByRef Project As CountryLookup.ProjectModel)
            Dim Sindex As Integer = -1
            'add new Str
            vSTR.Add(New Strut(True, Project))
            Sindex = vSTR.Count - 1
            'copy the attributes of this strut to the new one
            Me.CopyTo(vSTR(Sindex), False)
            'raise isActive
            ReDim vSTR(Sindex).IsActive(LCend)
            For i As Integer = LCstart To LCend
                vSTR(Sindex).IsActive(i) = True 'raise them on this entity as well
            Next
            vSTR(Sindex).Name = "StrSplay-" & (Sindex + 1)
            vSTR(Sindex).GENERALTYPE = TypeTwo
            vSTR(Sindex).EndConnectionItemTag = EndItemTag
            Project.SetStrut3DWaleTagsFromIndexes(vSTR(Sindex))
            Project.CheckStrutsTagsForDifferentWalerIndex()

        End Sub
        ''' <summary>
        ''' Same copy and stage steps, made TypeThree and spanning two items by tag. Both waler tags
        ''' are cleared and no project tag update follows.
        ''' </summary>
        Public Sub Add_NewStrutSplay3DStrutToStrut(ByRef vSTR As List(Of Strut), ByRef LCstart As Integer, ByVal LCend As Integer, ByRef EndItemTag As String, ByRef Project As CountryLookup.ProjectModel, ByRef StartPlateTag As String)
            Dim Sindex As Integer = -1
            'add new Str
            vSTR.Add(New Strut(True, Project))
            Sindex = vSTR.Count - 1
            'copy the attributes of this strut to the new one
            Me.CopyTo(vSTR(Sindex), False)
            'raise isActive
            ReDim vSTR(Sindex).IsActive(LCend)
            For i As Integer = LCstart To LCend
                vSTR(Sindex).IsActive(i) = True 'raise them on this entity as well
            Next
            vSTR(Sindex).Name = "StrSplayStrutToStrut-" & (Sindex + 1)
            vSTR(Sindex).GENERALTYPE = TypeThree
            vSTR(Sindex).EndConnectionItemTag = EndItemTag
            vSTR(Sindex).StartConnectionItemTag = StartPlateTag
            vSTR(Sindex).WL1_TAG = ""
            vSTR(Sindex).WL2_TAG = ""

        End Sub

        ''' <summary>
        ''' Returns where this strut's chosen end sits along waler ln, measured from the waler's
        ''' start node. When the end node is the waler's start, the offset is the answer. Otherwise
        ''' it is counted from the far end: length 10 and OFFset1 3 give 3 or 7. If the chosen end
        ''' does not use a waler, the result is 0.
        ''' </summary>
        Public Function DistanceFromStartWaleNode(ByRef ln As WalerAnalysis.Waler, ByVal bN1isStart As Boolean, ByRef PT As List(Of NodeTools.Node), ByRef pbm As List(Of GeometryHelpers.NodeWithLayers), ByRef WALLS As List(Of WallModel.WallPerimeter), ByRef L As List(Of WalerAnalysis.Waler), ByRef itisWeld As Boolean) As Double
            Dim len1 As Double = ln.ReturnLength(PT, pbm, WALLS, L, itisWeld)
            Dim LenFromStart As Double
            If itisWeld = False Then
                If bN1isStart Then 'if n1 is the start of the line
                    If UseWaleN1 Then
                        If StartNodeIndex = ln.GetStartNodeIndex(WALLS(ln.WP_Index).SEGS(ln.WS_Index)) Then
                            LenFromStart = OFFset1
                        Else
                            LenFromStart = len1 - OFFset1
                        End If
                        Return (LenFromStart)
                    End If

                Else

                    If UseWaleN2 Then
                        If EndNodeIndex = ln.GetStartNodeIndex(WALLS(ln.WP_Index).SEGS(ln.WS_Index)) Then
                            LenFromStart = OFFset2
                        Else
                            LenFromStart = len1 - OFFset2
                        End If
                        Return (LenFromStart)
                    End If


                End If
            Else 'yes both end fixed to nodes on plan

                Dim jM As Integer
                Dim SENodes As List(Of NodeTools.Node) 'start and end nodes
                Dim SENodesAdOpp As List(Of NodeTools.Node)
                If bN1isStart Then 'if n1IsStart

                    If UseWaleN1 Then
                        jM = ln.GetStartNodeIndex(WALLS(ln.WP_Index).SEGS(ln.WS_Index))

                        SENodes = ln.GetStartEndNodes(PT, pbm, WALLS, L, False)
                        SENodesAdOpp = ln.GetStartEndNodes(PT, pbm, WALLS, L, True)
                        If StartNodeIndex = jM Then
                            LenFromStart = OFFset1
                            If GeometryHelpers.NodesMatchPlan(SENodes(0), SENodesAdOpp(0), True) = False Then LenFromStart += GeometryHelpers.Node_DistancePlan(SENodesAdOpp(0), SENodes(0))
                        Else
                            LenFromStart = len1 - OFFset1
                            If GeometryHelpers.NodesMatchPlan(SENodes(1), SENodesAdOpp(1), True) = False Then LenFromStart = GeometryHelpers.Node_DistancePlan(SENodesAdOpp(0), SENodes(1)) - OFFset1
                        End If

                    End If

                Else
                    If UseWaleN2 Then
                        jM = ln.GetStartNodeIndex(WALLS(ln.WP_Index).SEGS(ln.WS_Index))
                        SENodes = ln.GetStartEndNodes(PT, pbm, WALLS, L, False)
                        SENodesAdOpp = ln.GetStartEndNodes(PT, pbm, WALLS, L, True)
                        If EndNodeIndex = jM Then
                            LenFromStart = GeometryHelpers.Node_DistancePlan(SENodesAdOpp(0), SENodes(0)) + OFFset2
                        Else
                            LenFromStart = GeometryHelpers.Node_DistancePlan(SENodesAdOpp(0), SENodes(1)) - OFFset2
                        End If
                    End If

                End If
                Return LenFromStart
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Takes the strut's segment nodes from SetStartAndEndNodes and measures their direction
        ''' from the X axis. The direction runs start to end when bN1isStart is False and end to
        ''' start otherwise.
        ''' </summary>
        Public Function MyAngle(ByRef PTS As List(Of NodeTools.Node), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef bN1isStart As Boolean, ByRef WALLS As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel) As Double
            Try
                Dim SnodeSEG As NodeTools.Node
                Dim EnodeSEG As NodeTools.Node
                Dim ANGLE As Double
                Dim Val1 As Double
                Dim Val2 As Double
                SetStartAndEndNodes(SnodeSEG, EnodeSEG, PTS, Val1, Val2, WALLS, Walers, False, Project, False, False)
                If bN1isStart = False Then
                    ANGLE = GeometryHelpers.FindAnglefromX(SnodeSEG.X, SnodeSEG.Y, EnodeSEG.X, EnodeSEG.Y)
                Else
                    ANGLE = GeometryHelpers.FindAnglefromX(EnodeSEG.X, EnodeSEG.Y, SnodeSEG.X, SnodeSEG.Y)
                End If
                Return ANGLE
            Catch

            End Try
            ' Any exception in finding the nodes or angle yields 0, which cannot be told apart
            ' from a real zero angle.
            Return 0
        End Function

    End Class
End Module
