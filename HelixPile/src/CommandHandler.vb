' Builds support elements from picked coordinates and appends them to the caller's list. The three
' builders make an anchor that starts where a picked segment meets a tunnel model's outer line, a
' column between two supports, and a slab column whose ends may each be a free point, a support or
' an existing support element. Each builder sets up the start end first, then the end, and adds
' the element only after SetSupport has run on it. The X and Z arrays hold the picked points:
' index GetInt(1) is used for the start and index GetInt(0) for the far point. When ErrRaise is
' set, MsgBox prompts let the user change the connection, the angle, a node position, or add a
' section slot.
Partial Friend Module CalculationModule

    Partial Public Class CommandHandler

        ''' <summary>
        ''' Προσθήκη αγκύρωσης σε στοιχείο τοίχου
        ''' </summary>
        ''' <param name="SEList">Λίστα στοιχείων</param>
        ''' <param name="X">Συντεταγμένη x</param>
        ''' <param name="Z">Συντεταγμένη z</param>
        ''' <param name="SEcounter">Σειριακός μετρητής στοιχείων</param>
        ''' <param name="FEcounter">Σειριακός μετρητής στοιχείων</param>
        Sub AddSupportElementOnTunnelInstance(ByRef SEList As List(Of SupportElements.SupportElement), ByRef X() As Double, ByRef Z() As Double, ByRef SEcounter As Integer, ByRef en As TunnelData.TunnelModel, ByRef startItemTag As String, ByRef FEcounter As Integer, ErrRaise As Boolean, ByRef gen As CountryLookup.ProjectModel, Optional tieback As SummaryTableBuilder.DesignSection = Nothing, Optional ConnectToFace As Boolean = True)
            Dim SENew As New SupportElements.SupportElement
            ' The start tag is stored before any prompt, so the anchor keeps its link to the
            ' picked item even if the connection type is later set to -1.
            SENew.ConnectStartItemTag = startItemTag
            ' The connection prompt appears only when both ErrRaise and ConnectToFace are true. In
            ' every other case ConnectionTypeStart keeps the value the new SupportElement was
            ' constructed with.
            If ErrRaise And ConnectToFace Then
                If MsgBox(TextDecoder.Decode("", 62799), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 62737)) = BinaryResources.GetInt(17) Then
                    SENew.ConnectionTypeStart = BinaryResources.GetInt(36)
                Else
                    SENew.ConnectionTypeStart = -1
                End If
            End If
            SENew.Type = BinaryResources.GetInt(1)
            Dim ang As Double
            ' The start node is not the picked point itself but the intersection of the picked
            ' segment with the tunnel model's outer line. The call also fills ang, which is read
            ' later to build the alternative angle. The returned DataPoint carries Z in its Y
            ' field.
            Dim pi As GraphDrawing2.DataPoint = en.getSegmentOuterLineIntersection(X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), X(BinaryResources.GetInt(0)), Z(BinaryResources.GetInt(0)), ang)
            SENew.StartNode.X = pi.X
            SENew.StartNode.Z = pi.Y
            SENew.LOff1 = BinaryResources.GetDouble(8)
            ' ΕΛΕΥΘΕΡΟ ΜΗΚΟΣ ΑΓΚΥΡΙΟΥ
            SENew.Lfree = BinaryResources.GetDouble(16)
            ' Lfix is the straight distance from the intersection to the far picked point, minus
            ' the free length set just above, rounded to GetInt(1) digits. For example, a distance
            ' of 12.4 with an Lfree of 5 gives an Lfix of 7.4. Lfree must therefore be assigned
            ' before this line.
            SENew.Lfix = System.Math.Round(Math.Abs(Math.Sqrt((pi.X - X(BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (pi.Y - Z(BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))) - SENew.Lfree, BinaryResources.GetInt(1))
            ' The direction runs from the far picked point back to the start point. The result of
            ' FindAnglefromX is scaled by GetDouble(90)/GetDouble(10), and GetDouble(90) is then
            ' subtracted to give SENew.Angle.
            Dim angleDeg As Double = GeometryHelpers.FindAnglefromX(X(BinaryResources.GetInt(0)), Z(BinaryResources.GetInt(0)), X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1))) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)

            SENew.Angle = angleDeg - BinaryResources.GetDouble(90)
            If ErrRaise Then
                ' If the user accepts, the segment-based angle is replaced by one taken from ang.
                ' That value uses the same scaling, with both GetDouble(198) and GetDouble(90)
                ' subtracted.
                If MsgBox(TextDecoder.Decode("", 58915), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 60619)) = BinaryResources.GetInt(17) Then
                    SENew.Angle = ang * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(198) - BinaryResources.GetDouble(90)
                End If
            End If

            ' Stages are sized from FEcounter before SetActive is called, and SetActive receives
            ' SEcounter together with the same stage count.
            SENew.SetStages(FEcounter)
            SENew.SetActive(SEcounter, FEcounter, BinaryResources.GetInt(0) <> 0)
            SENew.Spacing = BinaryResources.GetDouble(60)
            Dim sectionindex As Integer = -1
            ' Searches gen.Slots for the first slot whose Type equals GetInt(0), starting at index
            ' GetInt(1). The first match becomes SectionIndex, and any later slots of that type
            ' are ignored.
            For i As Integer = BinaryResources.GetInt(1) To gen.Slots.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If gen.Slots(i).Type = BinaryResources.GetInt(0) Then
                    sectionindex = i
                    SENew.SectionIndex = sectionindex
                    Exit For
                End If
            Next
            ' This branch runs when the search found nothing, so sectionindex is still -1. Without
            ' ErrRaise, or if the user declines, no slot is added and SectionIndex keeps its
            ' initial value.
            If sectionindex < BinaryResources.GetInt(1) Then
                If ErrRaise = True Then
                    If MsgBox(TextDecoder.Decode("", 62054), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 62653)) = BinaryResources.GetInt(17) Then
                        ' The index one past the current upper bound is computed first, and the
                        ' array is then resized with Preserve so that existing slots keep their
                        ' contents.
                        Dim index As Integer = gen.Slots.GetUpperBound(BinaryResources.GetInt(1))
                        index += BinaryResources.GetInt(0)
                        ReDim Preserve gen.Slots(index + BinaryResources.GetInt(0) - 1)
                        ' The new slot starts from the contents of slot GetInt(1). Its rebar
                        ' material, strand count, type, names, free area and diameters are then
                        ' overwritten using the rebar entry CountryLookup.Rebars(GetInt(17)).
                        gen.Slots(index) = gen.Slots(BinaryResources.GetInt(1))
                        gen.Slots(index).RebarMatIndex = BinaryResources.GetInt(1)
                        gen.Slots(index).Nstrands = BinaryResources.GetDouble(9)
                        gen.Slots(index).Type = BinaryResources.GetInt(0)
                        gen.Slots(index).Name = CountryLookup.Rebars(BinaryResources.GetInt(17)).Name
                        gen.Slots(index).Afree = CountryLookup.Rebars(BinaryResources.GetInt(17)).SteelArea
                        gen.Slots(index).BarName = CountryLookup.Rebars(BinaryResources.GetInt(17)).Name
                        gen.Slots(index).Dstrand = CountryLookup.Rebars(BinaryResources.GetInt(17)).Diameter
                        gen.Slots(index).Dinternal = BinaryResources.GetDouble(8)
                        ' The yield value comes from the steel code of the first design section,
                        ' unless a tieback section was passed, in which case that section's steel
                        ' code is used.
                        Dim steelcodeindex As Integer = gen.DesignSections(BinaryResources.GetInt(1)).SteelCodeIndex
                        If tieback IsNot Nothing Then
                            steelcodeindex = tieback.SteelCodeIndex
                        End If
                        gen.Slots(index).Fmax = Math.Round(gen.Slots(index).TiebackFmax(gen.GeneralInfo, SteelCodes.CodeRecords(steelcodeindex).Yield), BinaryResources.GetInt(3))
                        ' Fmax is computed twice, once from the steel code yield and once from
                        ' AllSTR. Both results are rounded to GetInt(3) digits, and the second
                        ' assignment is the value the slot keeps.
                        gen.Slots(index).Fmax = Math.Round(gen.Slots(index).TiebackFmax(gen.GeneralInfo, gen.Slots(index).AllSTR), BinaryResources.GetInt(3))
                        ' The anchor points at the newly appended slot, which replaces the -1 left
                        ' by the failed search.
                        SENew.SectionIndex = index
                    End If
                End If
            End If
            ' This unit-system check overrides the spacing set earlier, and it runs whether or not
            ' a slot was added.
            If gen.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then SENew.Spacing = BinaryResources.GetDouble(83)
            SENew.SetSupport()
            ' A tag is assigned only when a tieback section is supplied; otherwise the anchor is
            ' added with the Tag it was constructed with.
            If tieback IsNot Nothing Then SENew.Tag = tieback.CalculationOptions.ReturnSetNextSupportElementTag()
            SEList.Add(SENew)

        End Sub


        ''' <summary>
        ''' Προσθήκη στοιχείου στύλου
        ''' </summary>
        Sub AddSupportElementColumn(ByRef SEList As List(Of SupportElements.SupportElement), ByRef X() As Double, ByRef Z() As Double, ByRef sectioncount As Integer, ByRef gen As SummaryTableBuilder.DesignSection, ByRef tagarray As List(Of String), ErrRaise As Boolean)
            Dim SENew As SupportElements.SupportElement
            ' The method does anything only when exactly GetInt(3) tags were selected. The tag at
            ' index GetInt(1) describes the start, and the tag at index GetInt(0) describes the
            ' end.
            If tagarray.Count = BinaryResources.GetInt(3) Then
                Select Case TagNumbering.TagCounters.ItemTypeFromTag(tagarray(BinaryResources.GetInt(1)))
                    Case BinaryResources.GetInt(35)

                    Case BinaryResources.GetInt(33)
                        Dim pl As SoilReinforcement.Support = gen.CalculationOptions.ReturnSupportFromTag(gen, tagarray(BinaryResources.GetInt(1)))
                        ' The start must resolve to a support whose Type is GetInt(2) or
                        ' GetInt(0). Otherwise the method returns without adding anything.
                        If pl Is Nothing OrElse Not (pl.Type = BinaryResources.GetInt(2) Or pl.Type = BinaryResources.GetInt(0)) Then Exit Sub
                        SENew = New SupportElements.SupportElement
                        SENew.ConnectionTypeStart = BinaryResources.GetInt(33)
                        SENew.ConnectStartItemTag = tagarray(BinaryResources.GetInt(1))
                        SENew.Type = BinaryResources.GetInt(0)
                        SENew.StartNode.X = X(BinaryResources.GetInt(1))
                        ' The start node takes its X from the picked point but its Z from the
                        ' support's elevation. LOff1 records the horizontal distance between the
                        ' picked X and the support's BaseOffset.
                        SENew.StartNode.Z = pl.Elevation
                        SENew.LOff1 = Math.Abs(pl.BaseOffset - X(BinaryResources.GetInt(1)))
                        SENew.SetStages(gen.GetNumberOfStages())
                        SENew.SetActive(sectioncount, gen.GetNumberOfStages(), BinaryResources.GetInt(0) <> 0)
                        SENew.Spacing = BinaryResources.GetDouble(93)
                        ' When the unit system is above GetInt(0), the spacing is replaced by
                        ' GetDouble(11).
                        If gen.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then SENew.Spacing = BinaryResources.GetDouble(11)
                End Select
                ' The end must also be a support of an allowed type. If it is not, the column is
                ' built but never added to SEList.
                Select Case TagNumbering.TagCounters.ItemTypeFromTag(tagarray(BinaryResources.GetInt(0)))
                    Case BinaryResources.GetInt(33)
                        Dim pl As SoilReinforcement.Support = gen.CalculationOptions.ReturnSupportFromTag(gen, tagarray(BinaryResources.GetInt(0)))
                        If pl IsNot Nothing Then
                            If pl.Type = BinaryResources.GetInt(2) Or pl.Type = BinaryResources.GetInt(0) Then
                                SENew.EndNode.X = X(BinaryResources.GetInt(0))
                                If ErrRaise Then
                                    ' If the user accepts, the end X is set to the start X, so
                                    ' both nodes share X and only their elevations differ.
                                    If MsgBox(TextDecoder.Decode("", 61388), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 59583)) = BinaryResources.GetInt(17) Then
                                        SENew.EndNode.X = X(BinaryResources.GetInt(1))
                                    End If
                                End If
                                SENew.Type = BinaryResources.GetInt(0)
                                SENew.EndNode.Z = pl.Elevation
                                ' Lfree is the full distance between the nodes, computed from the
                                ' final node positions, so it must come after the X prompt and the
                                ' assignment of the end Z.
                                SENew.Lfree = Math.Sqrt((SENew.StartX() - SENew.EndX()) ^ BinaryResources.GetDouble(11) + (SENew.StartZ() - SENew.EndZ()) ^ BinaryResources.GetDouble(11))
                                SENew.LOff2 = Math.Abs(pl.BaseOffset - SENew.EndX())
                                SENew.ConnectionTypeEnd = BinaryResources.GetInt(33)
                                SENew.ConnectEndItemTag = tagarray(BinaryResources.GetInt(0))
                                ' The angle is measured from the end node toward the start node,
                                ' using the same scaling and offset as the anchor.
                                SENew.Angle = GeometryHelpers.FindAnglefromX(SENew.EndX(), SENew.EndZ(), SENew.StartX(), SENew.StartZ()) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(90)
                                SENew.SetSupport()
                                ' The tag comes from the design section's CalculationOptions, and
                                ' it is taken just before the element is added.
                                SENew.Tag = gen.CalculationOptions.ReturnSetNextSupportElementTag()
                                SEList.Add(SENew)
                            End If
                        End If
                End Select
            End If
        End Sub


        ''' <summary>
        ''' Προσθήκη στοιχείου στύλου σε ψηφιόγραμμα πδαφους και πασσάλου
        ''' </summary>
        Sub AddSupportElementSlabColumn(ByRef gen As CountryLookup.ProjectModel, ByRef SEList As List(Of SupportElements.SupportElement), ByRef X() As Double, ByRef Z() As Double, ByRef SEcounter As Integer, ByRef gp As SummaryTableBuilder.DesignSection, ByRef selectiontagarray As List(Of String), ByVal ErrRaise As Boolean)
            Dim SENew As SupportElements.SupportElement
            ' As in the column builder, exactly GetInt(3) tags are required, and the start is
            ' resolved before the end.
            If selectiontagarray.Count = BinaryResources.GetInt(3) Then
                Select Case TagNumbering.TagCounters.ItemTypeFromTag(selectiontagarray(BinaryResources.GetInt(1)))
                    ' A tag type of -1 marks a free point: the start uses the picked X and Z
                    ' directly, with no connected item and an empty tag.
                    Case -1
                        SENew = New SupportElements.SupportElement
                        SENew.ConnectionTypeStart = -1
                        SENew.ConnectStartItemTag = ""
                        SENew.Type = BinaryResources.GetInt(3)
                        SENew.StartNode.X = X(BinaryResources.GetInt(1))
                        SENew.StartNode.Z = Z(BinaryResources.GetInt(1))
                        SENew.LOff1 = BinaryResources.GetDouble(8)
                        SENew.SetStages(gp.GetNumberOfStages())
                        SENew.SetActive(SEcounter, gp.GetNumberOfStages(), BinaryResources.GetInt(0) <> 0)
                        SENew.Spacing = BinaryResources.GetDouble(9)
                    Case BinaryResources.GetInt(33)
                        Dim pl As SoilReinforcement.Support = gp.CalculationOptions.ReturnSupportFromTag(gp, selectiontagarray(BinaryResources.GetInt(1)))
                        ' A support start is accepted only for support types GetInt(2) or
                        ' GetInt(0). Otherwise the method exits before any element is created.
                        If pl Is Nothing OrElse Not (pl.Type = BinaryResources.GetInt(2) Or pl.Type = BinaryResources.GetInt(0)) Then Exit Sub
                        SENew = New SupportElements.SupportElement
                        SENew.ConnectionTypeStart = BinaryResources.GetInt(33)
                        SENew.ConnectStartItemTag = selectiontagarray(BinaryResources.GetInt(1))
                        SENew.Type = BinaryResources.GetInt(3)
                        SENew.StartNode.X = X(BinaryResources.GetInt(1))
                        SENew.StartNode.Z = pl.Elevation
                        SENew.LOff1 = Math.Abs(pl.BaseOffset - X(BinaryResources.GetInt(1)))
                        SENew.SetStages(gp.GetNumberOfStages())
                        SENew.SetActive(SEcounter, gp.GetNumberOfStages(), BinaryResources.GetInt(0) <> 0)
                        SENew.Spacing = BinaryResources.GetDouble(93)
                        If gp.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then SENew.Spacing = BinaryResources.GetDouble(11)
                    Case BinaryResources.GetInt(34)
                        ' A start on an existing support element needs that element to be found by
                        ' its tag; if it is not found, the method returns.
                        Dim selectedSupport As SupportElements.SupportElement = gp.CalculationOptions.ReturnSupportElementFromTag(gp, selectiontagarray(BinaryResources.GetInt(1)))
                        If selectedSupport Is Nothing Then Exit Sub
                        SENew = New SupportElements.SupportElement
                        ' A NaN start Z is replaced by the far point's Z before the intersection
                        ' is computed. Because Z is passed ByRef, the caller's array keeps the
                        ' change.
                        If Double.IsNaN(Z(BinaryResources.GetInt(1))) Then
                            Z(BinaryResources.GetInt(1)) = Z(BinaryResources.GetInt(0))
                        End If
                        Dim newx As Double, newz As Double
                        ' The start node is placed where the picked segment crosses the selected
                        ' element. LOff1 is then the distance from that element's start node to
                        ' the crossing point.
                        GeometryHelpers.LineSegmentsIntesect(X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), X(BinaryResources.GetInt(0)), Z(BinaryResources.GetInt(0)), selectedSupport.StartX(), selectedSupport.StartZ(), selectedSupport.EndX(), selectedSupport.EndZ(), newx, newz)
                        SENew.ConnectionTypeStart = BinaryResources.GetInt(34)
                        SENew.ConnectStartItemTag = selectiontagarray(BinaryResources.GetInt(1))
                        SENew.Type = BinaryResources.GetInt(3)
                        SENew.StartNode.X = newx
                        SENew.StartNode.Z = newz
                        SENew.LOff1 = Math.Sqrt((selectedSupport.StartX() - newx) ^ BinaryResources.GetDouble(11) + (selectedSupport.StartZ() - newz) ^ BinaryResources.GetDouble(11))
                        SENew.SetStages(gp.GetNumberOfStages())
                        SENew.SetActive(SEcounter, gp.GetNumberOfStages(), BinaryResources.GetInt(0) <> 0)
                        SENew.Spacing = BinaryResources.GetDouble(93)
                        If gp.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then SENew.Spacing = BinaryResources.GetDouble(11)
                End Select
                Dim pl2 As SoilReinforcement.Support
                ' The end is resolved by the tag at index GetInt(0). Each branch that succeeds
                ' finishes the element and adds it to SEList.
                Select Case TagNumbering.TagCounters.ItemTypeFromTag(selectiontagarray(BinaryResources.GetInt(0)))
                    Case -1
                        SENew.EndNode.X = X(BinaryResources.GetInt(0))
                        SENew.EndNode.Z = Z(BinaryResources.GetInt(0))
                        ' An angle is computed here only so the two prompts below can test its
                        ' sine. The angle is computed again after the prompts, because either
                        ' prompt may move the end node.
                        SENew.Angle = GeometryHelpers.FindAnglefromX(SENew.EndX(), SENew.EndZ(), SENew.StartX(), SENew.StartZ()) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(90)
                        If ErrRaise Then
                            ' When the absolute sine is below GetDouble(5), the user may set the
                            ' end Z equal to the start Z, which puts both nodes at the same Z.
                            If Math.Abs(Math.Sin(GeometryHelpers.ToRadians(SENew.Angle))) < BinaryResources.GetDouble(5) Then
                                If MsgBox(TextDecoder.Decode("", 58033), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 63451)) = BinaryResources.GetInt(17) Then
                                    SENew.EndNode.Z = Z(BinaryResources.GetInt(1))
                                End If
                            End If

                            ' When the absolute sine is above GetDouble(2), the user may set the
                            ' end X equal to the start X. Both checks use the angle from before
                            ' either prompt ran.
                            If Math.Abs(Math.Sin(GeometryHelpers.ToRadians(SENew.Angle))) > BinaryResources.GetDouble(2) Then
                                If MsgBox(TextDecoder.Decode("", 58226), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 63451)) = BinaryResources.GetInt(17) Then
                                    SENew.EndNode.X = X(BinaryResources.GetInt(1))
                                End If
                            End If
                        End If

                        SENew.Type = BinaryResources.GetInt(3)
                        ' The free length and the angle use the nodes as they stand after the
                        ' prompts. The end has no connection, so LOff2 is taken from GetDouble(8).
                        SENew.Lfree = Math.Sqrt((SENew.StartX() - SENew.EndX()) ^ BinaryResources.GetDouble(11) + (SENew.StartZ() - SENew.EndZ()) ^ BinaryResources.GetDouble(11))
                        SENew.LOff2 = BinaryResources.GetDouble(8)
                        SENew.ConnectionTypeEnd = -1
                        SENew.ConnectEndItemTag = ""
                        SENew.Angle = GeometryHelpers.FindAnglefromX(SENew.EndX(), SENew.EndZ(), SENew.StartX(), SENew.StartZ()) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(90)
                        ' Spacing is the FlangeWidth of slab GetInt(1) multiplied by
                        ' gen.GeneralInfo.x, rounded to GetInt(2) digits. It replaces whatever
                        ' spacing the start branch set, so the slab model gen must have that slab
                        ' defined.
                        SENew.Spacing = System.Math.Round(gen.Slabs(BinaryResources.GetInt(1)).FlangeWidth * gen.GeneralInfo.x, BinaryResources.GetInt(2))
                        SENew.SetSupport()
                        SENew.Tag = gp.CalculationOptions.ReturnSetNextSupportElementTag()
                        SEList.Add(SENew)
                    Case BinaryResources.GetInt(33)
                        pl2 = gp.CalculationOptions.ReturnSupportFromTag(gp, selectiontagarray(BinaryResources.GetInt(0)))
                        If pl2 IsNot Nothing Then
                            If pl2.Type = BinaryResources.GetInt(2) Or pl2.Type = BinaryResources.GetInt(0) Then
                                ' For a support end, X starts at the picked far point and Z at the
                                ' support's elevation. The prompt can move X to the start X.
                                SENew.EndNode.X = X(BinaryResources.GetInt(0))
                                If ErrRaise Then
                                    If MsgBox(TextDecoder.Decode("", 58226), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 63451)) = BinaryResources.GetInt(17) Then
                                        SENew.EndNode.X = X(BinaryResources.GetInt(1))
                                    End If
                                End If
                                SENew.Type = BinaryResources.GetInt(3)
                                SENew.EndNode.Z = pl2.Elevation
                                SENew.Lfree = Math.Sqrt((SENew.StartX() - SENew.EndX()) ^ BinaryResources.GetDouble(11) + (SENew.StartZ() - SENew.EndZ()) ^ BinaryResources.GetDouble(11))

                                ' LOff2 mirrors LOff1: it is the horizontal distance from the end
                                ' X to the end support's BaseOffset.
                                SENew.LOff2 = Math.Abs(pl2.BaseOffset - SENew.EndX())
                                SENew.ConnectionTypeEnd = BinaryResources.GetInt(33)
                                SENew.ConnectEndItemTag = selectiontagarray(BinaryResources.GetInt(0))
                                SENew.Angle = GeometryHelpers.FindAnglefromX(SENew.EndX(), SENew.EndZ(), SENew.StartX(), SENew.StartZ()) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(90)
                                SENew.Spacing = System.Math.Round(gen.Slabs(BinaryResources.GetInt(1)).FlangeWidth * gen.GeneralInfo.x, BinaryResources.GetInt(2))
                                SENew.SetSupport()
                                SENew.Tag = gp.CalculationOptions.ReturnSetNextSupportElementTag()
                                SEList.Add(SENew)
                            End If
                        End If
                    Case BinaryResources.GetInt(34)
                        Dim selectedSupport As SupportElements.SupportElement = gp.CalculationOptions.ReturnSupportElementFromTag(gp, selectiontagarray(BinaryResources.GetInt(0)))
                        If selectedSupport IsNot Nothing Then
                            Dim newx As Double, newz As Double
                            ' The crossing point is computed from the original picked segment
                            ' against the selected end element, and it becomes the end node. LOff2
                            ' is measured from that element's start node.
                            GeometryHelpers.LineSegmentsIntesect(X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), X(BinaryResources.GetInt(0)), Z(BinaryResources.GetInt(0)), selectedSupport.StartX(), selectedSupport.StartZ(), selectedSupport.EndX(), selectedSupport.EndZ(), newx, newz)
                            SENew.EndNode.X = newx
                            SENew.EndNode.Z = newz
                            SENew.LOff2 = Math.Sqrt((selectedSupport.StartX() - newx) ^ BinaryResources.GetDouble(11) + (selectedSupport.StartZ() - newz) ^ BinaryResources.GetDouble(11))
                            SENew.Type = BinaryResources.GetInt(3)
                            ' Lfree and the angle are computed only after both nodes are fixed, so
                            ' they reflect the crossing points at either end.
                            SENew.Lfree = Math.Sqrt((SENew.StartX() - SENew.EndX()) ^ BinaryResources.GetDouble(11) + (SENew.StartZ() - SENew.EndZ()) ^ BinaryResources.GetDouble(11))
                            SENew.ConnectionTypeEnd = BinaryResources.GetInt(34)
                            SENew.ConnectEndItemTag = selectiontagarray(BinaryResources.GetInt(0))
                            SENew.Angle = GeometryHelpers.FindAnglefromX(SENew.EndX(), SENew.EndZ(), SENew.StartX(), SENew.StartZ()) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) - BinaryResources.GetDouble(90)
                            ' As in the other end branches, slab flange width sets the spacing
                            ' before SetSupport and tagging.
                            SENew.Spacing = System.Math.Round(gen.Slabs(BinaryResources.GetInt(1)).FlangeWidth * gen.GeneralInfo.x, BinaryResources.GetInt(2))
                            SENew.SetSupport()
                            SENew.Tag = gp.CalculationOptions.ReturnSetNextSupportElementTag()
                            SEList.Add(SENew)
                        End If
                End Select
            End If
        End Sub
    End Class

End Module
