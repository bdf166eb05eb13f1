Imports DeepEx2

Partial Module WallStressCalculator

    ''' <summary>
    ''' Parses one retaining-wall record from Str, starting at index, into Ret and returns the
    ''' position just past the last field it consumed, so the caller can continue from there. Fields
    ''' must be read in exactly the order they were written, and Version decides which optional
    ''' blocks are present. Each optional block either reads its fields or assigns defaults.
    ''' Exceptions in the leading fixed fields reach the caller, while anything failing after them
    ''' is swallowed and the position reached so far is returned.
    ''' </summary>
    Public Function StringToRT_wall(ByRef Ret As WallData, ByVal index As Integer, ByRef Str As String, ByRef G As WallAnalysis.RetainingWall, ByRef Separator As String, ByVal Version As Double, ByRef Input As ProjectInfoHelper.ProjectInfo2, ByRef InternalForces As WallDesign.Wall) As Integer

        Dim Sub_S As String
        Dim i As Integer = index
        i = index
        Sub_S = Str.Substring(index, BinaryResources.GetInt(54))
        ' Every field follows one pattern: find the next Separator at or after i, take the text in
        ' between, convert it, then move i past the text and one separator character, which
        ' assumes a one-character Separator. For example, with Str = "2.5;4.0;..." (Separator ";")
        ' and i = 0, iSep is 3, Sub_S is "2.5", BaseWidth becomes 2.5 and i becomes 4. CDbl, CBool
        ' and CInt use the current culture, so the decimal mark must match the writer's.
        Dim iSep As Integer = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.BaseWidth = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.WallHeight = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Th = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Tk = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Ts = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Tt = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Xh = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Xk = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Xs = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Xt = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Yk = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
        ' A group ends with cf.p(0) instead of Separator, and i then skips
        ' BinaryResources.GetInt(3) characters after the field instead of one. The reader and the
        ' writer must agree on both.
        iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Ys = CDbl(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
        ' Flags go through CBool, so the text must be a Boolean literal or a number; any nonzero
        ' number reads as True.
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseBackSlope = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseFrontSlope = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseKey = CBool(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
        ' Indices go through CInt, which rounds fractional text instead of rejecting it.
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.BottomRightIndex = CInt(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.iKey1 = CInt(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.iKey2 = CInt(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.iTopL = CInt(Sub_S) : i = i + (Sub_S.Length + 1)
        iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.iTopR = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))

        ' From here on, any exception lands in the empty handler at the end. A malformed tail
        ' therefore leaves the remaining fields of Ret as they were, and the function still
        ' returns i.
        Try
            iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i)
            Dim k As Integer
            Dim n As Integer
            ' n is the upper bound of the node arrays, not a count. n = 2 reads three X/Y pairs
            ' into indices 0 to 2, and a negative n skips the list without resizing.
            n = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
            If n >= 0 Then
                ' ReDim Preserve keeps existing values up to n and drops any entries above it.
                ReDim Preserve Ret.NodeX(n)
                ReDim Preserve Ret.NodeY(n)
                For k = 0 To n
                    ' Each node is stored as X ended by Separator, then Y ended by the group
                    ' terminator.
                    iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.NodeX(k) = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                    iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.NodeY(k) = CDbl(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
                Next k
            End If

            ' Records at or below this version carry no element flags, so stem, toe and heel are
            ' switched on and back-face drainage and edge drive are switched off. A Version that
            ' meets neither comparison reads nothing here and leaves these fields as they were.
            If Version <= BinaryResources.GetDouble(858) Then
                Ret.UseStem = True : Ret.UseToe = True : Ret.UseHeel = True : Ret.DrainBackFace = False : Ret.UseDriveAtBackEdge = False
            ElseIf Version >= BinaryResources.GetDouble(285) Then
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseStem = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseToe = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseHeel = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.UseDriveAtBackEdge = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.DrainBackFace = CBool(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
            End If

            ' The shrinkage bar, Depth and ProfileCount are read as one block. Without the block,
            ' the bar name is empty, area, diameter and depth take resource values, and there is a
            ' single profile.
            If Version >= BinaryResources.GetDouble(850) Then
                '"REB Shrink"
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.REB_Shrink.Name = Sub_S : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.REB_Shrink.Diameter = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.REB_Shrink.SteelArea = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)

                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Depth = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.ProfileCount = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
            Else
                Ret.REB_Shrink.SteelArea = BinaryResources.GetDouble(9)
                Ret.REB_Shrink.Diameter = BinaryResources.GetDouble(9)
                Ret.REB_Shrink.Name = ""
                Ret.Depth = BinaryResources.GetDouble(95)
                Ret.ProfileCount = 1
            End If

            Try
                ' Path and line geometry are built here, after the outline and nodes and before
                ' the reinforcement block, because the default branches below size the
                ' reinforcement set from Ret.LineSegments. A failure in either call is ignored and
                ' parsing continues.
                Set_RT_WallPath(Ret, G, Input, CountryLookup.Project3D)
                Set_RT_Wall_Lines(Ret, G)

            Catch ex As Exception
            End Try

            If Version <= BinaryResources.GetDouble(858) Then
                ' Legacy records get one reinforcement per LineSegments index, with index 0 as the
                ' minimum. If LineSegments is Nothing, GetUpperBound throws and the outer handler
                ' ends the parse here.
                n = Ret.LineSegments.GetUpperBound(0)
                If n <= 0 Then n = 0
                Ret.ResizeReinforcementSet(n, True)
                For k = 0 To n
                    ' The default area is the bar count for k times the single-bar area, both read
                    ' through Ret's getters after the resize.
                    Ret.Reinforcements(k).Use = True : Ret.Reinforcements(k).Position2 = BinaryResources.GetDouble(9) : Ret.Reinforcements(k).SteelArea = Ret.GetReinforcementCount(k) * Ret.GetReinforcement(k).SteelArea
                Next k
            ElseIf Version >= BinaryResources.GetDouble(285) Then
                ' As with the nodes, n is an upper bound. n = 1 reads two reinforcement records of
                ' eight fields each.
                iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : n = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
                If n >= 0 Then
                    Ret.ResizeReinforcementSet(n, True)
                    For k = 0 To n
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).Use = CBool(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).Bar.Name = Sub_S : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).Bar.Diameter = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).SteelArea = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).SteelArea = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).CentreCoord = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).Position2 = CDbl(Sub_S) : i = i + (Sub_S.Length + 1)
                        iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Reinforcements(k).Space = CDbl(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
                        ' String.Replace swaps every occurrence of cf.p(2) or cf.p(52) in the name
                        ' with GeometryHelpers.ConfigTextTwo, not only the leading one.
                        If Ret.GetReinforcement(k).Name.StartsWith(cf.p(2)) Then Ret.Reinforcements(k).Bar.Name = Ret.GetReinforcement(k).Name.Replace(cf.p(2), GeometryHelpers.ConfigTextTwo)
                        If Ret.GetReinforcement(k).Name.StartsWith(cf.p(52)) Then Ret.Reinforcements(k).Bar.Name = Ret.GetReinforcement(k).Name.Replace(cf.p(52), GeometryHelpers.ConfigTextTwo)
                    Next k
                Else
                    ' A negative stored bound means no reinforcement records follow. One default
                    ' entry is made per line segment, falling back to a single entry when
                    ' LineSegments cannot be read.
                    Try
                        n = Ret.LineSegments.GetUpperBound(0)
                    Catch ex As Exception
                        n = 0
                    End Try
                    Ret.ResizeReinforcementSet(n, True)
                    For k = 0 To n
                        Ret.Reinforcements(k).Use = True
                        ' Defaults are copied from the first bottom layer of the first diaphragm
                        ' in InternalForces. If that layer does not exist, the outer handler stops
                        ' the parse.
                        Ret.Reinforcements(k).Bar = InternalForces.Diaphragm(0).RSbot(0).Bar
                        Ret.Reinforcements(k).CentreCoord = InternalForces.Diaphragm(0).RSbot(0).CentreCoord
                        Ret.Reinforcements(k).Position2 = BinaryResources.GetDouble(9)
                        ' Spacing is FlangeWidth divided by the layer's Position2, rounded to
                        ' BinaryResources.GetInt(3) digits. It is used only when Position2 reaches
                        ' the GetDouble(9) value; otherwise a resource default spacing is used.
                        If InternalForces.Diaphragm(0).RSbot(0).Position2 >= BinaryResources.GetDouble(9) Then
                            Ret.Reinforcements(k).Space = Math.Round(InternalForces.Diaphragm(0).FlangeWidth / InternalForces.Diaphragm(0).RSbot(0).Position2, BinaryResources.GetInt(3))
                        Else
                            Ret.Reinforcements(k).Space = BinaryResources.GetDouble(95)
                        End If
                        Ret.Reinforcements(k).SteelArea = Ret.GetReinforcementCount(k) * Ret.GetReinforcement(k).SteelArea
                    Next k
                End If

            End If


            ' Both material indices default to 0 for records older than this version.
            If Version >= BinaryResources.GetDouble(295) Then
                iSep = Str.IndexOf(Separator, i) : Sub_S = Str.Substring(i, iSep - i) : Ret.ConcMatIndex = CInt(Sub_S) : i = i + (Sub_S.Length + 1)
                iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.ConcSteelIndex = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
            Else
                Ret.ConcMatIndex = 0
                Ret.ConcSteelIndex = 0
            End If

            If Version >= BinaryResources.GetDouble(741) Then
                iSep = Str.IndexOf(cf.p(0), i) : Sub_S = Str.Substring(i, iSep - i) : Ret.Type = CInt(Sub_S) : i = i + (Sub_S.Length + BinaryResources.GetInt(3))
            Else
                Ret.Type = 0
            End If

            ' isold is the first value in this block and can only raise GeneralType to 1. For
            ' versions that also carry the later GeneralType field, that read overrides this
            ' result.
            Dim isold As Boolean
            If Version >= BinaryResources.GetDouble(272) Then
                isold = UnitConversions.GetTextToCharNew(Str, i, Separator)
                Ret.WidthH = UnitConversions.GetTextToCharNew(Str, i, Separator)
                Ret.SpaceH = UnitConversions.GetTextToCharNew(Str, i, Separator)
                Ret.Sact = UnitConversions.GetTextToCharNew(Str, i, Separator)
                ' The last field of this block ends with the character from
                ' BinaryResources.GetInt(24) instead of Separator.
                Ret.Spass = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
            Else
                isold = False
                Ret.WidthH = BinaryResources.GetDouble(9)
                Ret.SpaceH = BinaryResources.GetDouble(9)
                Ret.Sact = BinaryResources.GetDouble(9)
                Ret.Spass = BinaryResources.GetDouble(9)
            End If

            Ret.GeneralType = 0
            If isold Then Ret.GeneralType = 1

            ' UserPT is emptied and the flag reset before the versioned read, so a record without
            ' points leaves none behind from earlier content of Ret.
            Ret.UserPT.Clear()
            Ret.useUserPTS = False
            If Version >= BinaryResources.GetDouble(851) Then
                Ret.Name = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.useUserPTS = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Dim Cnt As Integer
                Cnt = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                ' Cnt is a real count, unlike n above. Cnt = 3 reads three points, and any Cnt
                ' below 1 reads none.
                If Cnt >= 1 Then
                    For k = 0 To Cnt - 1
                        Dim PT As New GraphDrawing2.DataPoint
                        PT.X = UnitConversions.GetTextToCharNew(Str, i, Separator)
                        PT.Y = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                        Ret.UserPT.Add(PT)
                    Next
                End If
            End If
            Dim usy As Integer
            usy = Input.UnitSystem
            Try
                ' PileResults gets one entry per reinforcement, and entry k uses nodes k and k +
                ' 1, so m reinforcements need m + 1 nodes. The first failing call, such as one
                ' that runs past the node arrays, ends the loop and leaves later entries without
                ' lines.
                ReDim Preserve Ret.PileResults(Ret.Reinforcements.Count - 1)
                n = Ret.PileResults.GetUpperBound(0)
                For k = 0 To n
                    Dim k2 As Integer = k + 1
                    SetNormalLine_Reinforcement(Ret.GetReinforcement(k), Ret.REB_Shrink, Ret.Depth, Ret.PileResults(k).XValues, Ret.PileResults(k).YValues, Ret.NodeX(k), Ret.NodeX(k2), Ret.NodeY(k), Ret.NodeY(k2), Ret.GetReinforcementCover(k), -Ret.GetReinforcementCover(k), -Ret.GetReinforcementCover(k), usy, Input)
                Next k
            Catch ex As Exception
            End Try

            ' This pass also renames reinforcements made by the default branches, which skipped
            ' the earlier renaming, and the shrinkage bar.
            If Ret.Reinforcements IsNot Nothing Then
                For k = 0 To Ret.Reinforcements.Count - 1
                    If Ret.GetReinforcement(k).Name.StartsWith(cf.p(2)) Then Ret.Reinforcements(k).Bar.Name = Ret.GetReinforcement(k).Name.Replace(cf.p(2), GeometryHelpers.ConfigTextTwo)
                Next k
                If Ret.REB_Shrink.Name.StartsWith(cf.p(2)) Then Ret.REB_Shrink.Name = Ret.REB_Shrink.Name.Replace(cf.p(2), GeometryHelpers.ConfigTextTwo)
            End If
            If Ret.REB_Shrink.Name.StartsWith(cf.p(52)) Then Ret.REB_Shrink.Name = Ret.REB_Shrink.Name.Replace(cf.p(52), GeometryHelpers.ConfigTextTwo)


            ' Newer records carry the cap dimensions. For older ones, defaults are applied only
            ' when Input.UnitSystem is above 1, with L1_cap taken as BaseWidth minus a resource
            ' offset. Otherwise the cap values stay unchanged.
            If Version >= BinaryResources.GetDouble(852) Then
                Ret.UseCap = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.h1_cap = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.h2_cap = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.L1_cap = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.L2_cap = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
            Else
                If Input.UnitSystem > 1 Then
                    Ret.h1_cap = BinaryResources.GetDouble(101) : Ret.h2_cap = BinaryResources.GetDouble(101) : Ret.L1_cap = Ret.BaseWidth - BinaryResources.GetDouble(43) : Ret.L2_cap = BinaryResources.GetDouble(15)
                End If
            End If

            If Version >= BinaryResources.GetDouble(853) Then
                Ret.CopeTop = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.AngleCope = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Hcope = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
            Else
                Ret.CopeTop = False
            End If

            If Version >= BinaryResources.GetDouble(854) Then
                Ret.GeneralType = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.PilesAreFixed = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.AbutmentWidth = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Dim cnt As Integer
                cnt = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                ' A negative count skips the embedded XML and leaves i where it is.
                If cnt >= 0 Then
                    Dim endind2 As Integer

                    Dim iStart As Integer
                    Dim iEnd As Integer

                    ' The XML starts BinaryResources.GetInt(2) characters after i. It ends one
                    ' character before the dagger symbol found from iStart. If no dagger is found,
                    ' it ends right after the closing text cf.p(14), which is then included in the
                    ' substring. Parsing resumes BinaryResources.GetInt(3) characters past
                    ' endind2.
                    iStart = i
                    iStart = iStart + BinaryResources.GetInt(2)

                    endind2 = GeometryHelpers.IndexOfGetDaggerSymbol(Str, iStart)
                    If endind2 < 0 Then
                        endind2 = Str.IndexOf(cf.p(14), i) + cf.p(14).Length
                        iEnd = endind2
                    Else
                        iEnd = endind2 - 1
                    End If

                    Sub_S = Str.Substring(iStart, iEnd - iStart)

                    Ret.readXMLString(Sub_S)
                    i = endind2 + BinaryResources.GetInt(3)
                End If

            End If

            ' Older records keep their Quay values, except that the two wall thicknesses get
            ' resource defaults when UnitSystem is above 1.
            If Version >= BinaryResources.GetDouble(855) Then ' "Quay"
                Ret.Quay_Nx = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Quay_Ny = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Quay_TwallExternal = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Quay_TwallInternal = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Quay_Tceiling = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                Ret.Quay_Tfloor = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
            Else
                If Input.UnitSystem > 1 Then
                    Ret.Quay_TwallExternal = BinaryResources.GetDouble(51) : Ret.Quay_TwallInternal = BinaryResources.GetDouble(9)
                End If
            End If
            ' InfillZones is emptied first, so records without this block yield no zones. Its XML
            ' is cut out the same way as above, with cf.p(26) as the fallback end text.
            Ret.InfillZones.Clear()
            If Version >= BinaryResources.GetDouble(856) Then
                Dim cnt As Integer = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                If cnt >= 0 Then
                    Dim endind2 As Integer

                    Dim iStart As Integer
                    Dim iEnd As Integer

                    iStart = i
                    iStart = iStart + BinaryResources.GetInt(2)

                    endind2 = GeometryHelpers.IndexOfGetDaggerSymbol(Str, iStart)

                    If endind2 < 0 Then
                        endind2 = Str.IndexOf(cf.p(26), i) + cf.p(26).Length
                        iEnd = endind2
                    Else
                        iEnd = endind2 - 1
                    End If

                    Sub_S = Str.Substring(iStart, iEnd - iStart)

                    Ret.readXMLStringInfillZones(Sub_S)
                    i = endind2 + BinaryResources.GetInt(3)
                End If

            End If

            ' Blocks is emptied and refilled in the same way, with cf.p(28) as the fallback end
            ' text. SegmentBlock.readXMLStringSegmentBlocks adds the blocks to the existing list.
            Ret.Blocks.Clear()
            If Version >= BinaryResources.GetDouble(857) Then
                Dim cnt As Integer = UnitConversions.GetTextToCharNew(Str, i, ChrW(BinaryResources.GetInt(24)))
                If cnt >= 0 Then
                    Dim endind2 As Integer

                    Dim iStart As Integer
                    Dim iEnd As Integer

                    iStart = i
                    iStart = iStart + BinaryResources.GetInt(2)

                    endind2 = GeometryHelpers.IndexOfGetDaggerSymbol(Str, iStart)

                    If endind2 < 0 Then
                        endind2 = Str.IndexOf(cf.p(28), i) + cf.p(28).Length
                        iEnd = endind2
                    Else
                        iEnd = endind2 - 1
                    End If

                    Sub_S = Str.Substring(iStart, iEnd - iStart)

                    SegmentGeometry.SegmentBlock.readXMLStringSegmentBlocks(Sub_S, Ret.Blocks)

                    i = endind2 + BinaryResources.GetInt(3)
                End If

            End If

            iSep = iSep

        Catch ex As Exception

        End Try

        ' This is the position after the last field consumed, or the point where parsing stopped
        ' if an error was caught.
        Return i
    End Function

End Module
