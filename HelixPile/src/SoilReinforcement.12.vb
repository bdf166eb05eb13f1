' Restores one support's settings from a list of XML elements by matching each element's local
' name and assigning its text to the matching field or property, converting from string
' implicitly. Per-stage values are held in parallel arrays. A section element first supplies a
' count that resizes every array, and each stage element after it fills the next index in order.
' Stage parameter and footing elements are passed to their own readers. After the loop, the stage
' parameter list is padded so that it covers every index of the IsActive array.
Imports System.Xml

Partial Module SoilReinforcement

#Region "Read Write"

    Partial Public Class Support
        ''' <summary>
        ''' Reads every node in the list once, in document order. Element names that match no case
        ''' are ignored, and a name that appears twice keeps its later value. Scalar assignments
        ''' take InnerText and rely on implicit conversion, so text that cannot convert to the
        ''' target type raises an exception and stops the read, leaving the values set before it in
        ''' place.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)

            For Each _node As XmlNode In nodes

                Select Case _node.LocalName

                    Case "Tag"
                        Tag = _node.InnerText
                    Case "Angle"
                        Angle = _node.InnerText
                    Case "AnglePlane"
                        AnglePlane = _node.InnerText

                    Case "AutoLength"
                        ' AutoLength is read here as a whole array, but the stage elements below
                        ' can overwrite it entry by entry. For each index, whichever appears later
                        ' in the document wins.
                        XmlStore.ReadBooleanArrayFromXML(_node, AutoLength)
                    Case "AllowTension"
                        AllowTension = _node.InnerText
                    Case "StrutSectionType"
                        StrutSectionType = _node.InnerText
                    Case "ReleaseSlabVerticalEnds"
                        ReleaseSlabVerticalEnds = _node.InnerText
                    Case "ReleaseEndReaction"
                        ReleaseEndReaction = _node.InnerText

                    ' The section node is processed child by child, and order matters. The count
                    ' child must come before any stage child so that the arrays are already large
                    ' enough for index c.
                    Case "SectionType"
                        ' c starts at -1 so that the first stage child writes index 0 after its
                        ' increment.
                        Dim c As Integer = -1
                        For Each subNode As XmlNode In _node.ChildNodes
                            Select Case subNode.LocalName

                                Case TextDecoder.Decode("", 59774)
                                    ' ReDim x(sCount) sets the upper bound to sCount, so a count
                                    ' of 4 gives five entries, indices 0 through 4.
                                    Dim sCount As Integer = subNode.InnerText
                                    ' IsActive is recreated without Preserve, so all of its
                                    ' entries start False before the later Preserve line resizes
                                    ' it again. The other arrays keep their existing entries up to
                                    ' the new length and take default values beyond it.
                                    ReDim IsActive(sCount)
                                    ReDim Preserve AutoLength(sCount)
                                    ReDim Preserve AxialForces(sCount)
                                    ReDim Preserve FxBasic(sCount)
                                    ReDim Preserve Depth(sCount)
                                    ReDim Preserve DisplacementsEnd(sCount)
                                    ReDim Preserve FxST(sCount)
                                    ReDim Preserve FxEND(sCount)
                                    ReDim Preserve Prestress(sCount)
                                    ReDim Preserve IsActive(sCount)
                                    ReDim Preserve IsFixedatEnd(sCount)
                                    ReDim Preserve IsFixedatWall(sCount)
                                    ReDim Preserve IsPrestressed(sCount)
                                    ReDim Preserve Pall(sCount)
                                    ReDim Preserve Pthermal(sCount)
                                    ReDim Preserve PallGEO(sCount)
                                    ReDim Preserve PallSTR(sCount)
                                    ReDim Preserve Prestress(sCount)
                                    ReDim Preserve Pult(sCount)
                                    ReDim Preserve PultGEO(sCount)
                                    ReDim Preserve PultSTR(sCount)
                                    ReDim Preserve ResultsExist(sCount)
                                    ReDim Preserve StressCheck(sCount)
                                    ReDim Preserve LiveLoads(sCount)
                                    ReDim Preserve ThermalE(sCount)
                                    ReDim Preserve TreatSlabAsPlug(sCount)
                                    ReDim Preserve PaccidentH(sCount)
                                    ReDim Preserve PaccidentY(sCount)
                                    ReDim Preserve Temperature(sCount)

                                Case TextDecoder.Decode("", 57625)
                                    ' Each stage child advances c by one, so the third stage child
                                    ' in the document fills index 2. More stage children than
                                    ' sCount plus one would index past the end of the arrays and
                                    ' throw.
                                    c += 1
                                    ' Children of one stage may appear in any order and in any
                                    ' subset. An array whose element is absent keeps whatever
                                    ' value the resize left at that index.
                                    For Each child As XmlNode In subNode.ChildNodes
                                        Select Case child.LocalName

                                            Case "AutoLength"
                                                ' CBool and CDbl fail on text they cannot parse,
                                                ' just as the implicit conversions elsewhere do, and
                                                ' the read stops at that point.
                                                AutoLength(c) = (CBool(child.InnerText))
                                            Case "Fx"
                                                AxialForces(c) = (CDbl(child.InnerText))
                                            Case "FxBasic"
                                                FxBasic(c) = (CDbl(child.InnerText))
                                            Case "FxST"
                                                FxST(c) = (CDbl(child.InnerText))
                                            Case "FxEND"
                                                FxEND(c) = (CDbl(child.InnerText))
                                            Case "Prestress"
                                                Prestress(c) = (CDbl(child.InnerText))

                                            Case "IsActive"
                                                IsActive(c) = (CBool(child.InnerText))
                                            Case "IsFixedatEnd"
                                                IsFixedatEnd(c) = (CBool(child.InnerText))
                                            Case "IsFixedatWall"
                                                IsFixedatWall(c) = (CBool(child.InnerText))
                                            Case "IsPrestressed"
                                                IsPrestressed(c) = (CBool(child.InnerText))

                                            Case "Pall"
                                                Pall(c) = (CDbl(child.InnerText))
                                            Case "Pthermal"
                                                Pthermal(c) = (CDbl(child.InnerText))
                                            Case "PallGEO"
                                                PallGEO(c) = (CDbl(child.InnerText))
                                            Case "PallSTR"
                                                PallSTR(c) = (CDbl(child.InnerText))
                                            Case "Pult"
                                                Pult(c) = (CDbl(child.InnerText))
                                            Case "PultGEO"
                                                PultGEO(c) = (CDbl(child.InnerText))
                                            Case "PultSTR"
                                                PultSTR(c) = (CDbl(child.InnerText))
                                            Case "ResultsExist"
                                                ResultsExist(c) = (CBool(child.InnerText))
                                            Case "StressCheck"
                                                StressCheck(c) = (CDbl(child.InnerText))
                                            Case "wL"
                                                ' The wL element is stored in LiveLoads, so here the
                                                ' case string, not the array name, is what must
                                                ' match the XML.
                                                LiveLoads(c) = (CDbl(child.InnerText))
                                            Case "ThermalE"
                                                ThermalE(c) = (CDbl(child.InnerText))

                                            Case "TreatSlabAsPlug"
                                                TreatSlabAsPlug(c) = (CBool(child.InnerText))
                                            Case "PaccidentH"
                                                PaccidentH(c) = (CDbl(child.InnerText))
                                            Case "PaccidentY"
                                                PaccidentY(c) = (CDbl(child.InnerText))
                                            Case "Temperature"
                                                Temperature(c) = (CDbl(child.InnerText))

                                        End Select

                                    Next

                            End Select

                        Next

                    ' These cases match names produced by TextDecoder.Decode and, like the
                    ' literal-named cases around them, assign one scalar value straight from the
                    ' node text.
                    Case TextDecoder.Decode("", 63529)
                        EA = _node.InnerText
                    Case TextDecoder.Decode("", 58218)
                        EI = _node.InnerText
                    Case TextDecoder.Decode("", 58373)
                        ename = _node.InnerText
                    Case TextDecoder.Decode("", 58835)
                        BaseSpringMethod = _node.InnerText
                    Case TextDecoder.Decode("", 59643)
                        BaseSubgradeReaction = _node.InnerText
                    Case TextDecoder.Decode("", 59694)
                        FSP_MAX = _node.InnerText
                    Case TextDecoder.Decode("", 57580)
                        FSP_MIN = _node.InnerText
                    Case TextDecoder.Decode("", 63055)
                        Index = _node.InnerText
                    Case TextDecoder.Decode("", 62960)
                        IsPile = _node.InnerText
                    Case TextDecoder.Decode("", 61050)
                        IsPermanent = _node.InnerText
                    Case TextDecoder.Decode("", 60813)
                        IsSlave = _node.InnerText
                    Case TextDecoder.Decode("", 63586)
                        IsHelicalAnchor = _node.InnerText
                    Case TextDecoder.Decode("", 61137)
                        kROT = _node.InnerText
                    Case TextDecoder.Decode("", 62128)
                        TranslationalStiffness = _node.InnerText
                    Case TextDecoder.Decode("", 61511)
                        Kx = _node.InnerText
                    Case TextDecoder.Decode("", 57405)
                        Lfix = _node.InnerText
                    Case TextDecoder.Decode("", 61573)
                        Lfree = _node.InnerText
                    Case TextDecoder.Decode("", 60376)
                        LuH = _node.InnerText
                    Case TextDecoder.Decode("", 60621)
                        LuV = _node.InnerText
                    Case TextDecoder.Decode("", 58914)
                        Rmax = _node.InnerText
                    Case TextDecoder.Decode("", 59064)
                        Rmin = _node.InnerText
                    Case TextDecoder.Decode("", 57928)
                        Spacing = _node.InnerText
                    Case TextDecoder.Decode("", 63243)
                        ' Type is bracketed because it is a Visual Basic keyword used here as a
                        ' member name.
                        [Type] = _node.InnerText

                    Case "UseCustomUnbraced"
                        UseCustomUnbraced = _node.InnerText
                    Case "UseElastoPlastic"
                        UseElastoPlastic = _node.InnerText
                    Case "WallIndex"
                        WallIndex = _node.InnerText
                    Case "WallIndexEnd"
                        WallIndexEnd = _node.InnerText
                    Case "X"
                        ' X is stored as BaseOffset and Z as Elevation. Renaming either property
                        ' needs no change here, but changing the case strings changes which XML
                        ' elements are read.
                        BaseOffset = _node.InnerText
                    Case "Z"
                        Elevation = _node.InnerText
                    Case "Rfix"
                        Rfix = _node.InnerText
                    Case "MomentEffective"
                        MomentEffective = _node.InnerText

                    Case "WaleBeamIndex"
                        WaleBeamIndex = _node.InnerText
                    Case "WaleBeamIndexEnd"
                        WaleBeamIndexEnd = _node.InnerText
                    Case "MatIndex"
                        MatIndex = _node.InnerText
                    Case "UseMaterialStiff"
                        UseMaterialStiff = _node.InnerText
                    Case "MatType"
                        MatType = _node.InnerText
                    Case TextDecoder.Decode("", 62031)
                        ELPL_stiff = _node.InnerText

                    Case "Position"
                        Position = _node.InnerText
                    Case "IsConnectedToHeelBlock"
                        IsConnectedToHeelBlock = _node.InnerText
                    Case "HeelBlockConnectionIndex"
                        HeelBlockConnectionIndex = _node.InnerText
                    Case "BetaTemp"
                        BetaTemp = _node.InnerText
                    Case "AdjustStiffness"
                        AdjustStiffness = _node.InnerText
                    Case "StiffAdjustPercent"
                        StiffAdjustPercent = _node.InnerText
                    Case "SharedSupportIndex"
                        SharedSupportIndex = _node.InnerText
                    Case "ShareReactionload"
                        ShareReactionload = _node.InnerText
                    Case "MinEccentricity"
                        MinEccentricity = _node.InnerText
                    Case "MinEccentricityY"
                        MinEccentricityY = _node.InnerText
                    Case "IncludeSecondaryPY"
                        IncludeSecondaryPY = _node.InnerText
                    Case "MSE_ConnectionStrengthType"
                        MSE_ConnectionStrengthType = _node.InnerText
                    Case "MSE_ConnectionPercent"
                        MSE_ConnectionPercent = _node.InnerText
                    Case "MSE_ConnectionStrengthUser"
                        MSE_ConnectionStrengthUser = _node.InnerText

                    Case TextDecoder.Decode("", 61951)
                        ' Each stage parameter element creates a new ReinforcementParameters
                        ' object, which reads the element's children and is then appended.
                        ' Positions in the list therefore follow the order of these elements in
                        ' the document.
                        Dim stageParam As New AnchorModule.ReinforcementParameters
                        With stageParam
                            .ReadXML(_node.ChildNodes)
                        End With
                        SoilReinfStageParam.Add(stageParam)
                    Case TextDecoder.Decode("", 58837)
                        ' The footing reader receives the element itself rather than its children,
                        ' unlike the stage parameter reader above.
                        Footing.ReadFromXML(_node)

                End Select

            Next

            ' After all nodes are read, the upper bound of IsActive is taken as the last stage
            ' index. IsActive must therefore already be sized, either before this call or by the
            ' count element in the section node.
            Dim lastStage As Integer = IsActive.GetUpperBound(0)
            ' When the list holds fewer than lastStage plus one entries, default
            ' ReinforcementParameters objects are appended until there is at least one entry for
            ' every index from 0 to lastStage. A list that is already long enough is left
            ' untouched.
            If SoilReinfStageParam.Count - 1 < lastStage Then
                For i As Integer = SoilReinfStageParam.Count - 1 To lastStage
                    SoilReinfStageParam.Add(New AnchorModule.ReinforcementParameters)
                Next
            End If
        End Sub
    End Class

#End Region

End Module
