Imports System.Math

Partial Module CalculationModule
    Partial Public Class CommandHandler
        ''' <summary>
        ''' Builds one pile support element (Type 36) from the picked start point x(0), z(0) and end
        ''' point x(1), z(1), and appends it to elements. Both arrays need at least two entries. The
        ''' first tag in eID decides what the pile attaches to. If eID is empty, nothing is added.
        ''' </summary>
        Public Sub AddSupportElementPile(ByRef af As CountryLookup.ProjectModel, ByRef elements As List(Of SupportElements.SupportElement), ByRef x() As Double, ByRef z() As Double, ByRef iLOC As Integer, ByRef Sp As SummaryTableBuilder.DesignSection, ByRef eID As List(Of String), ByVal bStartNearEndNode As Boolean)
            '1. Determines the type of support element which the last support needs to attach to.
            '2. Attach X coords, Z coords, Label to the element
            If eID.Count > 0 Then
                ' Only item types -1, 33, 34 and 35 are handled. Any other type returned for
                ' eID(0) falls through the Select and adds nothing.
                Select Case TagNumbering.TagCounters.ItemTypeFromTag(eID(0))
                    Case -1
                        ' With no parent item, the pile starts exactly at the picked point and
                        ' LOff1 stays at the fixed 0.5. No Tag is assigned in this branch.
                        Dim newSP As New SupportElements.SupportElement
                        newSP.ConnectionTypeStart = -1 'will later change if we find a parent
                        newSP.ConnectStartItemTag = ""
                        newSP.Type = 36
                        newSP.StartNode.X = x(0)
                        newSP.StartNode.Z = z(0)
                        newSP.LOff1 = 0.5
                        newSP.EndNode.Z = z(1)

                        Dim newID As Integer
                        If bStartNearEndNode Then
                            ' A "Yes" sets the end X equal to the start X. A "No" leaves EndNode.X
                            ' as it was on the new element. Either way the angle below is forced
                            ' to -90.
                            If MsgBox("Pile will extend from point of the wall closest to mouse click. To change this, click inside the pile. Do you want to place the end-node of this pile to be the same x-coord as start?", vbYesNo + vbQuestion, UnitConversions.AppTitle & Chr(0) & "Note:This is relevant to propped struts or pushed struts.") = vbYes Then
                                newSP.EndNode.X = x(0)
                            End If
                            newSP.Angle = -90
                        Else
                            newSP.EndNode.X = x(1)
                            ' The value from FindAnglefromX is scaled by 90/(PI/2), which is
                            ' 180/PI, and then shifted by -90. For example, a returned PI/4 gives
                            ' 45 - 90 = -45.
                            newSP.Angle = GeometryHelpers.FindAnglefromX(newSP.EndX, newSP.EndZ, newSP.StartX, newSP.StartZ) * 90 / (PI / 2) - 90
                        End If
                        ' 5.0 is the default spacing. It is replaced by 2 further down when
                        ' UnitSystem is above 1.
                        newSP.Spacing = 5.0
                        newSP.Footing = New FootingModule.FootingPile
                        ' newID is the list count before this element is added, so the name is one
                        ' past it. With 3 existing elements the pile is named "P4".
                        newID = elements.Count
                        newSP.Footing.Element.MyPile.Name = "P" & CStr(newID + 1)
                        newSP.Footing.Element.MyPile.Type = 1
                        newSP.Footing.Element.MyPile.GeneralType = 0
                        newSP.Footing.Element.MyPile.Angle = newSP.Angle
                        newSP.Footing.Element.MyPile.X = newSP.StartX
                        newSP.Footing.Element.MyPile.Z = newSP.StartZ
                        newSP.Footing.Element.MyPile.Angle = newSP.Angle
                        newSP.Type = 36
                        newSP.LOff1 = 0.5

                        ' pl is the straight length between the two nodes. For example, start (0,
                        ' 0) and end (0, -10) give pl = 10.
                        Dim pl As Double = Math.Sqrt((newSP.EndX - newSP.StartX) ^ 2 + (newSP.EndZ - newSP.StartZ) ^ 2)
                        ' The pile gets a single section that spans the whole length pl.
                        Dim newSection As New HelixPile.Lsection(pl, 0)
                        ' The default free length is 2 in the first unit system, or 1.55 when
                        ' UnitSystem is above 1. The fixed length is then whatever remains of pl.
                        newSP.Footing.Element.MyPile.Lfree = 2 'ft
                        If Sp.ProjectInfo.UnitSystem > 1 Then newSP.Footing.Element.MyPile.Lfree = 1.55 'm
                        ' For pl = 10 and Lfree = 2 this gives Lfix = 8. A pile shorter than Lfree
                        ' gives a negative Lfix.
                        newSP.Footing.Element.MyPile.Lfix = pl - newSP.Footing.Element.Lfree
                        newSP.Lfree = newSP.Footing.Element.Lfree
                        newSP.Lfix = newSP.Footing.Element.Lfix
                        newSP.Footing.Element.MyPile.Li.Add(newSection)

                        ' ResetDetailedSection is called only after the pile's name, type, angle,
                        ' position, lengths and section have been filled in.
                        newSP.Footing.ResetDetailedSection(af)
                        ' Stage arrays are sized to the section's stage count first. SetActive is
                        ' then given the current stage iLOC and that same count.
                        newSP.SetStages(Sp.GetNumberOfStages)
                        newSP.SetActive(iLOC, Sp.GetNumberOfStages, True)
                        If Sp.ProjectInfo.UnitSystem > 1 Then
                            newSP.Spacing = 2
                        End If
                        ' SetSupport runs on the fully configured element before it enters the
                        ' list.
                        newSP.SetSupport()
                        elements.Add(newSP)
                    Case 33
                        Dim newSP As SupportElements.SupportElement
                        ' The parent is looked up as a soil reinforcement support by the clicked
                        ' tag. A pile is only created when that support exists and its Type is 1
                        ' or 2. A missing support or any other type adds nothing.
                        Dim s As SoilReinforcement.Support = Sp.CalculationOptions.ReturnSupportFromTag(Sp, eID(0))
                        If s Is Nothing Then
                        ElseIf s.Type = 2 Or s.Type = 1 Then
                            newSP = New SupportElements.SupportElement
                            ' Unlike the -1 and 35 branches, this branch draws a fresh element tag
                            ' from the calculation options.
                            newSP.Tag = Sp.CalculationOptions.ReturnSetNextSupportElementTag
                            newSP.ConnectionTypeStart = 33
                            newSP.ConnectStartItemTag = eID(0)
                            newSP.Type = 36
                            newSP.StartNode.X = x(0)
                            ' The start elevation is taken from the parent support's Elevation
                            ' rather than from the picked z(0).
                            newSP.StartNode.Z = s.Elevation
                            ' This horizontal offset from the parent's BaseOffset is provisional.
                            ' It is replaced further down by the distance measured along the
                            ' parent's incline.
                            newSP.LOff1 = Math.Abs(s.BaseOffset - x(0))
                            newSP.EndNode.Z = z(1)

                            Dim newID As Integer
                            If bStartNearEndNode Then
                                If MsgBox("Pile will extend from point of the wall closest to mouse click. To change this, click inside the pile. Do you want to place the end-node of this pile to be the same x-coord as start?", vbYesNo + vbQuestion, UnitConversions.AppTitle & Chr(0) & "Note:This is relevant to propped struts or pushed struts.") = vbYes Then
                                    newSP.EndNode.X = x(0)
                                End If
                                newSP.Angle = -90
                            Else
                                newSP.EndNode.X = x(1)
                                newSP.Angle = GeometryHelpers.FindAnglefromX(newSP.EndX, newSP.EndZ, newSP.StartX, newSP.StartZ) * 90 / (PI / 2) - 90
                            End If
                            newSP.Spacing = 5.0
                            newSP.Footing = New FootingModule.FootingPile
                            newID = elements.Count
                            newSP.Footing.Element.MyPile.Name = "P" & CStr(newID + 1)
                            newSP.Footing.Element.MyPile.Type = 1
                            newSP.Footing.Element.MyPile.GeneralType = 0
                            newSP.Footing.Element.MyPile.Angle = newSP.Angle
                            newSP.Footing.Element.MyPile.X = newSP.StartX
                            newSP.Footing.Element.MyPile.Z = newSP.StartZ
                            newSP.Footing.Element.MyPile.Angle = newSP.Angle
                            newSP.Type = 36
                            ' The horizontal offset is divided by the cosine of the parent's
                            ' angle, converted to radians, to give the distance along the parent.
                            ' For example, StartX 5, BaseOffset 2 and Angle 30 give 3 / cos(30°) ≈
                            ' 3.46. An angle near 90 makes the divisor near zero.
                            newSP.LOff1 = Abs((newSP.StartX - s.BaseOffset) / Cos(GeometryHelpers.ToRadians(s.Angle)))

                            Dim pl As Double = Math.Sqrt((newSP.EndX - newSP.StartX) ^ 2 + (newSP.EndZ - newSP.StartZ) ^ 2)
                            Dim newSection As New HelixPile.Lsection(pl, 0)
                            newSP.Footing.Element.MyPile.Lfree = 2 'ft
                            If Sp.ProjectInfo.UnitSystem > 1 Then newSP.Footing.Element.MyPile.Lfree = 1.55 'm
                            newSP.Footing.Element.MyPile.Lfix = pl - newSP.Footing.Element.Lfree
                            newSP.Lfree = newSP.Footing.Element.Lfree
                            newSP.Lfix = newSP.Footing.Element.Lfix
                            newSP.Footing.Element.MyPile.Li.Add(newSection)

                            newSP.Footing.ResetDetailedSection(af)
                            newSP.SetStages(Sp.GetNumberOfStages)
                            newSP.SetActive(iLOC, Sp.GetNumberOfStages, True)
                            If Sp.ProjectInfo.UnitSystem > 1 Then
                                newSP.Spacing = 2
                            End If
                            newSP.SetSupport()
                            elements.Add(newSP)
                        End If
                    Case 34
                        Dim newSP As SupportElements.SupportElement
                        ' The parent is looked up as an existing support element. A pile is only
                        ' created when the parent's Type is 3, which is the type
                        ' AddSupportElementSlab creates. Otherwise nothing is added.
                        Dim s As SupportElements.SupportElement = Sp.CalculationOptions.ReturnSupportElementFromTag(Sp, eID(0))
                        If s Is Nothing Then
                        ElseIf s.Type = 3 Then
                            newSP = New SupportElements.SupportElement
                            newSP.Tag = Sp.CalculationOptions.ReturnSetNextSupportElementTag
                            ' dx is the straight distance from the parent's start node to the
                            ' picked point, and it becomes LOff1. For example, parent start (0, 0)
                            ' and pick (3, 4) give 5. This branch never resets LOff1 afterwards.
                            Dim dx As Double = Sqrt((s.StartX() - x(0)) ^ 2 + (s.StartZ() - z(0)) ^ 2)
                            newSP.ConnectionTypeStart = 34
                            newSP.ConnectStartItemTag = eID(0)
                            newSP.Type = 36
                            newSP.StartNode.X = x(0)
                            newSP.StartNode.Z = z(0)
                            newSP.LOff1 = dx
                            newSP.EndNode.Z = z(1)

                            Dim newID As Integer
                            If bStartNearEndNode Then
                                If MsgBox("Pile will extend from point of the wall closest to mouse click. To change this, click inside the pile. Do you want to place the end-node of this pile to be the same x-coord as start?", vbYesNo + vbQuestion, UnitConversions.AppTitle & Chr(0) & "Note:This is relevant to propped struts or pushed struts.") = vbYes Then
                                    newSP.EndNode.X = x(0)
                                End If
                                newSP.Angle = -90
                            Else
                                newSP.EndNode.X = x(1)
                                newSP.Angle = GeometryHelpers.FindAnglefromX(newSP.EndX, newSP.EndZ, newSP.StartX, newSP.StartZ) * 90 / (PI / 2) - 90
                            End If
                            newSP.Spacing = 5.0
                            newSP.Footing = New FootingModule.FootingPile
                            newID = elements.Count
                            newSP.Footing.Element.MyPile.Name = "P" & CStr(newID + 1)
                            newSP.Footing.Element.MyPile.Type = 1
                            newSP.Footing.Element.MyPile.GeneralType = 0
                            newSP.Footing.Element.MyPile.Angle = newSP.Angle
                            newSP.Footing.Element.MyPile.X = newSP.StartX
                            newSP.Footing.Element.MyPile.Z = newSP.StartZ
                            newSP.Footing.Element.MyPile.Angle = newSP.Angle
                            newSP.Type = 36

                            Dim pl As Double = Math.Sqrt((newSP.EndX - newSP.StartX) ^ 2 + (newSP.EndZ - newSP.StartZ) ^ 2)
                            Dim newSection As New HelixPile.Lsection(pl, 0)
                            newSP.Footing.Element.MyPile.Lfree = 2 'ft
                            If Sp.ProjectInfo.UnitSystem > 1 Then newSP.Footing.Element.MyPile.Lfree = 1.55 'm
                            newSP.Footing.Element.MyPile.Lfix = pl - newSP.Footing.Element.Lfree
                            newSP.Lfree = newSP.Footing.Element.Lfree
                            newSP.Lfix = newSP.Footing.Element.Lfix
                            newSP.Footing.Element.MyPile.Li.Add(newSection)

                            newSP.Footing.ResetDetailedSection(af)
                            newSP.SetStages(Sp.GetNumberOfStages)
                            newSP.SetActive(iLOC, Sp.GetNumberOfStages, True)
                            If Sp.ProjectInfo.UnitSystem > 1 Then
                                newSP.Spacing = 2
                            End If
                            newSP.SetSupport()
                            elements.Add(newSP)
                        End If
                    Case 35
                        ' The pile records the clicked tag as its start connection without looking
                        ' that item up. It keeps the picked start point and the fixed LOff1 of
                        ' 0.5, and no Tag is assigned.
                        Dim newSP As New SupportElements.SupportElement
                        newSP.ConnectionTypeStart = 35
                        newSP.ConnectStartItemTag = eID(0)
                        newSP.Type = 36
                        newSP.StartNode.X = x(0)
                        newSP.StartNode.Z = z(0)
                        newSP.LOff1 = 0.5
                        newSP.EndNode.Z = z(1)

                        Dim newID As Integer
                        If bStartNearEndNode Then
                            If MsgBox("Pile will extend from point of the wall closest to mouse click. To change this, click inside the pile. Do you want to place the end-node of this pile to be the same x-coord as start?", vbYesNo + vbQuestion, UnitConversions.AppTitle & Chr(0) & "Note:This is relevant to propped struts or pushed struts.") = vbYes Then
                                newSP.EndNode.X = x(0)
                            End If
                            newSP.Angle = -90
                        Else
                            newSP.EndNode.X = x(1)
                            newSP.Angle = GeometryHelpers.FindAnglefromX(newSP.EndX, newSP.EndZ, newSP.StartX, newSP.StartZ) * 90 / (PI / 2) - 90
                        End If
                        newSP.Spacing = 5.0
                        newSP.Footing = New FootingModule.FootingPile
                        newID = elements.Count
                        newSP.Footing.Element.MyPile.Name = "P" & CStr(newID + 1)
                        newSP.Footing.Element.MyPile.Type = 1
                        newSP.Footing.Element.MyPile.GeneralType = 0
                        newSP.Footing.Element.MyPile.Angle = newSP.Angle
                        newSP.Footing.Element.MyPile.X = newSP.StartX
                        newSP.Footing.Element.MyPile.Z = newSP.StartZ
                        newSP.Footing.Element.MyPile.Angle = newSP.Angle
                        newSP.Type = 36
                        newSP.LOff1 = 0.5

                        Dim pl As Double = Math.Sqrt((newSP.EndX - newSP.StartX) ^ 2 + (newSP.EndZ - newSP.StartZ) ^ 2)
                        Dim newSection As New HelixPile.Lsection(pl, 0)
                        newSP.Footing.Element.MyPile.Lfree = 2 'ft
                        If Sp.ProjectInfo.UnitSystem > 1 Then newSP.Footing.Element.MyPile.Lfree = 1.55 'm
                        newSP.Footing.Element.MyPile.Lfix = pl - newSP.Footing.Element.Lfree
                        newSP.Lfree = newSP.Footing.Element.Lfree
                        newSP.Lfix = newSP.Footing.Element.Lfix
                        newSP.Footing.Element.MyPile.Li.Add(newSection)

                        newSP.Footing.ResetDetailedSection(af)
                        newSP.SetStages(Sp.GetNumberOfStages)
                        newSP.SetActive(iLOC, Sp.GetNumberOfStages, True)
                        If Sp.ProjectInfo.UnitSystem > 1 Then
                            newSP.Spacing = 2
                        End If
                        newSP.SetSupport()
                        elements.Add(newSP)
                End Select
            End If
        End Sub
        ''' <summary>
        ''' Appends copies of SSP to Y, stepping both LOff1 (starting at ySt) and LOff2 (starting at
        ''' SSP's own LOff2) by xintval2. Copying stops once LOff1 reaches yEnd minus 1.55 × Spacing
        ''' / 2. SSP itself is not added. xintval2 must be positive, or the loop never ends.
        ''' </summary>
        Public Sub ReplicateSupportElementAtRegularSpacings(ByRef SSP As SupportElements.SupportElement, ByRef Y As List(Of SupportElements.SupportElement), ByRef xintval2 As Double, ByRef ySt As Double, ByRef yEnd As Double, ByRef sp As SummaryTableBuilder.DesignSection)
            Dim yoffset As Double = ySt
            Dim x1off As Double = SSP.LOff2
            ' Example: ySt 0, yEnd 20, Spacing 5 and step 5 give a limit of 16.125, so four copies
            ' are made, at offsets 0, 5, 10 and 15. If ySt already reaches the limit, nothing is
            ' added.
            Do While yoffset < yEnd - 1.55 * SSP.Spacing / 2
                Dim newSP As New SupportElements.SupportElement
                SSP.CopyTo(newSP, False)
                ' Each copy receives its own new tag, so copies do not share SSP's tag.
                newSP.Tag = sp.CalculationOptions.ReturnSetNextSupportElementTag
                newSP.LOff1 = yoffset
                newSP.LOff2 = x1off
                ' Coordinates are rechecked only after both offsets have been written onto the
                ' copy.
                newSP.CheckCoordinates(sp, Nothing)
                yoffset = yoffset + xintval2
                x1off = x1off + xintval2
                Y.Add(newSP)
            Loop
        End Sub
        ''' <summary>
        ''' Creates a Type 3 element between the two picked points with no footing and no parent
        ''' connection. Its free length is the node-to-node distance and its fixed length is 0.5. It
        ''' is appended to elements.
        ''' </summary>
        Public Sub AddSupportElementSlab(ByRef af As CountryLookup.ProjectModel, ByRef elements As List(Of SupportElements.SupportElement), ByRef x() As Double, ByRef z() As Double, ByRef iLOC As Integer, ByRef Sp As SummaryTableBuilder.DesignSection, ByRef eID As List(Of String), ByVal bStartNearEndNode As Boolean)
            Dim newSP As New SupportElements.SupportElement
            newSP.ConnectionTypeStart = -1 'will later change if we find a parent
            newSP.ConnectStartItemTag = ""
            newSP.Type = 3
            newSP.StartNode.X = x(0)
            newSP.StartNode.Z = z(0)
            newSP.LOff1 = 0.5
            newSP.EndNode.Z = z(1)


            Dim d As Double
            If bStartNearEndNode Then
                If MsgBox("Pile will extend from point of the wall closest to mouse click. To change this, click inside the pile. Do you want to place the end-node of this pile to be the same x-coord as start?", vbYesNo + vbQuestion, UnitConversions.AppTitle & Chr(0) & "Note:This is relevant to propped struts or pushed struts.") = vbYes Then
                    newSP.EndNode.X = x(0)
                End If
                newSP.Angle = -90
            Else
                newSP.EndNode.X = x(1)
                newSP.Angle = GeometryHelpers.FindAnglefromX(newSP.EndX, newSP.EndZ, newSP.StartX, newSP.StartZ) * 90 / (PI / 2) - 90
            End If
            newSP.Spacing = 5.0
            newSP.LOff1 = 0.5
            ' For example, start (0, 0) and end (3, 4) give d = 5, stored as Lfree 5.00 after
            ' rounding to two decimals.
            d = Math.Sqrt(((newSP.EndX - newSP.StartX) ^ 2) + ((newSP.EndZ - newSP.StartZ) ^ 2))
            newSP.Lfree = Math.Round(d, 2)
            newSP.Lfix = 0.5

            newSP.SetStages(Sp.GetNumberOfStages)
            newSP.SetActive(iLOC, Sp.GetNumberOfStages, True)
            If Sp.ProjectInfo.UnitSystem > 1 Then
                newSP.Spacing = 2
            End If
            newSP.SetSupport()
            elements.Add(newSP)
        End Sub
        ''' <summary>
        ''' Clones the template tunnel, tags it with the next number, regenerates its regions and
        ''' stage activity, and appends it to the section's DistributedLoads.
        ''' </summary>
        Public Sub AddTunnelInstance(ByRef z1 As SummaryTableBuilder.DesignSection, ByRef ilastStage As Integer, ByRef newT2 As TunnelData.TunnelModel, ByRef TypeFx As List(Of TunnelData.TunnelSection), ByRef BuiltFx As List(Of HelixPile.LiningSection))
            ' ID is one past the current number of distributed loads. With 2 existing loads the
            ' new tunnel is tagged "T3".
            Dim ID As Integer = z1.DistributedLoads.Count + 1
            Dim newT As New TunnelData.TunnelModel
            newT = newT2.Clone(False)
            newT.Tag = "T" & CStr(ID)
            ' The clone must be regenerated before it is added, so its regions and stage flags
            ' come from the chosen tunnel section and the current stage count.
            RegenerateAndSetTunnelInstance(newT, ilastStage, TypeFx, BuiltFx, z1.GetNumberOfStages, z1.ProjectInfo)
            z1.DistributedLoads.Add(newT)
        End Sub
        ''' <summary>
        ''' Picks the tunnel section for newT, builds the tunnel's regions from it, and sets the
        ''' tunnel inactive before ilastStage and active from ilastStage through sCount.
        ''' </summary>
        Public Sub RegenerateAndSetTunnelInstance(ByRef newT As TunnelData.TunnelModel, ByRef ilastStage As Integer, ByRef TypeFx As List(Of TunnelData.TunnelSection), ByRef BuiltFx As List(Of HelixPile.LiningSection), ByRef sCount As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim i2 As Integer = 0
            Dim kk2 As TunnelData.TunnelSection
            ' An empty TypeFx gets a default section added to it. The caller's list therefore
            ' grows by one as a side effect.
            If TypeFx.Count = 0 Then
                kk2 = New TunnelData.TunnelSection(True)
                kk2.SetDefault(projectInfo)
                TypeFx.Add(kk2)
            Else
                i2 = TunnelData.TunnelSection.ReturnIndexBasedOnTag(newT.SectionTag, TypeFx)
                ' A SectionTag that matches nothing in TypeFx falls back to the first section.
                If i2 < 0 Then i2 = 0
            End If

            ' The tunnel's tag is rewritten to the chosen section, so a tag that failed to match
            ' now names the fallback section.
            newT.SectionTag = TypeFx(i2).Tag
            newT.GenerateRegions(TypeFx(i2), projectInfo, BuiltFx)

            ' Example: ilastStage 3 deactivates stages 0 to 2 and activates from stage 3. With
            ' ilastStage 0, the deactivation range is 0 to -1.
            newT.DeActivateFromStage(0, ilastStage - 1)
            newT.ActivateFromStage(ilastStage, sCount)
        End Sub
        ''' <summary>
        ''' Applies a spoken slope command to the ground surface of stage istage in section ID. It
        ''' needs an up/down word, a side and a valid number, and otherwise does nothing.
        ''' </summary>
        Public Sub HandleSetSlope(ByRef cf As VoiceCommands.ReasonData, ByRef sp() As SummaryTableBuilder.DesignSection, ByRef ID As Integer, ByRef istage As Integer, Optional bAskDeepeningOrNot As Boolean = True)
            If cf.HasUpDown Then
                If cf.HasSide AndAlso cf.HasValidNumber Then
                    ' Assigning 0 and 1 to this Boolean gives False and True.
                    Dim bSimple As Boolean = 0

                    ' iOption starts at 0, so when none of codes 0, 1 and 3 is present, the Case 0
                    ' branch is taken. The checks run in the order 1, then 0, then 3, and the last
                    ' match wins, so codes 1 and 3 together give 0.
                    Dim iOption As Integer
                    If cf.SupportCodes.Contains(2) Then bSimple = 1
                    If cf.SupportCodes.Contains(1) Then iOption = 1
                    If cf.SupportCodes.Contains(0) Then
                        iOption = -1
                    End If
                    If cf.SupportCodes.Contains(3) Then iOption = 0
                    Dim dif As Double = cf.ReturnFirstValidNumber
                    ' The slope passed on is always flagged as not simple, so it is multiplied
                    ' again by 2.0583 in SetLeftSlope or SetRightSlope. For example, 0.5 without
                    ' code 2 becomes 50 here and 102.915 there.
                    If Not bSimple Then dif *= 100 ' every 100 ft = 1 inch
                    Select Case iOption
                        Case -1
                            ' The left slope is anchored at the height of the last left-surface
                            ' point of wall 0.
                            Dim Y As Double = sp(ID).Walls(0).Stages(istage).LeftSurface(sp(ID).Walls(0).Stages(istage).LeftSurface.GetUpperBound(0)).Y
                            SetLeftSlope(sp(ID).Walls(0).Stages(istage), dif, False, sp(ID), 0, Y)
                        Case 0
                            ' The right slope of wall 0 is anchored at its first right-surface
                            ' point. Wall 1's stage is then matched to it, so Walls(1) must exist
                            ' here even when UseRightWall is off.
                            Dim Y As Double = sp(ID).Walls(0).Stages(istage).RightSurface(0).Y
                            SetRightSlope(sp(ID).Walls(0).Stages(istage), dif, False, sp(ID), 0, Y)
                            MatchCenterPointsForTwoWalls(sp(ID).Walls(0).Stages(istage), sp(ID).Walls(1).Stages(istage))
                        Case 1
                            ' With a right wall, the slope is applied to wall 1's right surface.
                            ' Otherwise it is applied to wall 0's right surface.
                            If sp(ID).UseRightWall Then
                                Dim Y As Double = sp(ID).Walls(1).Stages(istage).RightSurface(0).Y
                                SetRightSlope(sp(ID).Walls(1).Stages(istage), dif, False, sp(ID), 1, Y)
                            Else
                                Dim Y As Double = sp(ID).Walls(0).Stages(istage).RightSurface(0).Y
                                SetRightSlope(sp(ID).Walls(0).Stages(istage), dif, False, sp(ID), 0, Y)
                            End If
                        Case Else
                            Exit Sub
                    End Select
                End If
            End If
        End Sub
        ''' <summary>
        ''' Reduces the left surface to two points. Point 1 sits at the wall's X at height Y. Point
        ''' 0 keeps its old X and is raised by tan(ang) times the horizontal distance between the
        ''' two points.
        ''' </summary>
        Public Sub SetLeftSlope(ByRef s As StageListHelpers.StageSettings, ByRef dif As Double, ByRef bSimple As Boolean, ByRef sp As SummaryTableBuilder.DesignSection, ByRef iWall As Integer, ByRef Y As Double)
            Dim aa As Double
            Dim ang As Double = dif
            If Not bSimple Then ang = ang * 2.0583  'convert to actual
            ' ReDim without Preserve discards the existing points, so the outer X is saved before
            ' the array is rebuilt.
            aa = s.LeftSurface(0).X
            ReDim s.LeftSurface(1)
            s.LeftSurface(0).X = aa
            s.LeftSurface(1).Y = Y
            s.LeftSurface(1).X = sp.MyWall(iWall).X
            Dim dx As Double = Abs(s.LeftSurface(1).X - s.LeftSurface(0).X)
            ' Example: old X -20, wall X 0, Y 10 and tan(ang) = 0.1 give dx = 20 and a point 0
            ' height of 12.
            s.LeftSurface(0).Y = Y + Tan(ang) * dx
        End Sub
        ''' <summary>
        ''' Reduces the right surface to its first and last X positions. The first point is at
        ''' height Y and the second is raised by tan(ang) times their horizontal distance. With a
        ''' right wall present, the second point's X is then moved.
        ''' </summary>
        Public Sub SetRightSlope(ByRef s As StageListHelpers.StageSettings, ByRef dif As Double, ByRef bSimple As Boolean, ByRef sp As SummaryTableBuilder.DesignSection, ByRef iWall As Integer, ByRef Y As Double)
            Dim aa, bb, ang As Double
            ang = dif
            If bSimple = False Then ang = ang * 2.0583

            aa = s.RightSurface(0).X
            ' The last X is read before the array is shrunk, because ReDim Preserve to two points
            ' drops every later point.
            bb = s.RightSurface(s.RightSurface.GetUpperBound(0)).X
            'generate two points on the R wall tunnels
            ReDim Preserve s.RightSurface(1)

            s.RightSurface(0).Y = Y
            s.RightSurface(0).X = aa
            s.RightSurface(1).X = bb
            Dim dx As Double = Abs(bb - s.RightSurface(0).X)
            ' Example: X from 0 to 30, Y 5 and tan(ang) = 0.1 give an end height of 8.
            s.RightSurface(1).Y = Y + Tan(ang) * dx
            ' This X override happens after the rise is computed, so the height still reflects the
            ' original span. Wall 1 extends to the project's Right boundary, while other walls
            ' stop at wall 1's X.
            If sp.UseRightWall Then
                If iWall = 1 Then
                    s.RightSurface(1).X = sp.ProjectInfo.Right
                Else
                    s.RightSurface(1).X = sp.Walls(1).MyWall.X
                End If
            End If
        End Sub
        ''' <summary>
        ''' Turns a spoken water-level command into a SetWaterLevel call. It needs a valid number
        ''' plus either code 68 or a side word, and otherwise does nothing.
        ''' </summary>
        Public Sub HandleSetWaterLevel(ByRef cf As VoiceCommands.ReasonData, ByRef sp As SummaryTableBuilder.DesignSection, ByRef istage As Integer, Optional bAskifFull As Boolean = True)
            If cf.HasValidNumber Then
                If cf.SupportCodes.Contains(68) OrElse cf.HasSide Then
                    Dim bFull As Boolean = True
                    ' The side defaults to -1. The checks run in the order 0, 3, 1, 68 and the
                    ' last match wins, so code 68 overrides every side and selects option 3.
                    Dim iOption As Integer = -1
                    ' A local copy is used, so forcing stage 0 for code 68 does not change the
                    ' caller's ByRef istage.
                    Dim istageT As Integer = istage
                    If cf.SupportCodes.Contains(0) Then iOption = -1
                    If cf.SupportCodes.Contains(3) Then iOption = 0
                    If cf.SupportCodes.Contains(1) Then iOption = 1
                    If cf.SupportCodes.Contains(68) Then
                        iOption = 3
                        istageT = 0
                    End If
                    ' Code 6 clears bFull. Without it, bFull stays True.
                    If cf.SupportCodes.Contains(6) Then bFull = False

                    Dim dif As Double
                    dif = cf.ReturnFirstValidNumber

                    SetWaterLevel(sp, iOption, istageT, dif, bFull)
                End If
            End If
        End Sub
    End Class
End Module
