' Picks a replacement steel beam section by checking a set of candidate sections against one set
' of base forces and keeping the lightest one that passes. The first Optimize_Steel_Beam overload
' loads its candidates from the section database through UpdateBeamListFromDataBase_ARRAY and
' GetSteelBeamFromDataBaseNew, while the second takes them from a caller's list of
' SteelBeamSection values. Both screen the candidates with a required section modulus estimated
' from MomentX, give each candidate its own copy of the forces and check data, and run
' Analyze_SteelBeamsMultiple once over all of them. They then scan the results for sections of the
' base type whose StressCheck passes, optionally inside a depth window around the base beam. The
' passing sections are sorted and offered in FRM_OptimizeSlabsSelect, and the chosen one is
' written back into BaseBeam and sub_CalcSect by reference. The return flag starts from a resource
' value and changes only when a section is actually chosen.
Partial Module SteelBeamXml

    '================================================================================================================================
    Public Function Optimize_Steel_Beam(ByRef BaseBeam As SteelBeamSection, ByRef BaseForces As BeamLoadFunctions.BeamLoad, ByRef sub_CalcSect As BeamCheckData, ByRef tmpSectionName As String, _
              ByRef mySteelBeam_Param As SteelCodes.SteelCode, ByVal ShowMsg As Boolean, ByVal CheckSize As Boolean, _
              ByVal MoreThan As Double, ByVal LessThan As Double, ByVal Np As Integer, ByRef myCivil As ProjectInfoHelper.ProjectInfo2, ByRef Index_PNo As Integer, _
              ByRef Index_GroupNo As Integer, ByRef My_LDFactor As Double, ByRef SelectInx As Integer, ByRef MsgCase As String, _
              ByRef MySteelBeam_Steel As MaterialRoutines.Material(), _
              Optional ByVal LoadList As List(Of Double) = Nothing, Optional ByVal DefinedLength As Double = -1, _
              Optional ByVal AutoSelectSection As Boolean = False _
         ) As Boolean

        ' Modified starts from a resource flag and is switched to a second resource flag only
        ' where a chosen section is written into BaseBeam, so the caller can tell whether BaseBeam
        ' changed.
        Dim Modified As Boolean
        Modified = CBool(BinaryResources.GetInt(1))

        ' One checker instance serves the whole batch and is used once, for the combined analysis
        ' of every candidate.
        Dim MyEnvelopeLoad As SteelDesignChecks.BeamChecker
        MyEnvelopeLoad = New SteelDesignChecks.BeamChecker

        ' col_SteelMembers is passed to the database loader; for a base beam whose Type equals
        ' GetInt(2) it is replaced by -1 before the load.
        Dim col_SteelMembers As Integer = BinaryResources.GetInt(0)

        If BaseBeam.Type = BinaryResources.GetInt(2) Then
            col_SteelMembers = -1
        End If

        Dim tmp_DesiredLoads As List(Of Double)
        Dim i As Integer

        ' Each of the caller's loads is scaled by myCivil.Scale into a new list, which the
        ' database loader receives with its other filters.
        If Not LoadList Is Nothing Then
            tmp_DesiredLoads = New List(Of Double)
            For i = BinaryResources.GetInt(1) To LoadList.Count - BinaryResources.GetInt(0)
                tmp_DesiredLoads.Add(LoadList(i) * myCivil.Scale)
            Next
        End If


        Dim tmpListSectionName() As String = Nothing
        Dim tmpListSectionDepth() As Double = Nothing
        Dim tmpListSectionWeight() As Double = Nothing
        Dim tmpListSectionSxx() As Double = Nothing
        Dim ListSectionType() As Integer = Nothing


        ' The loader fills the five parallel arrays by reference, one entry per section, using the
        ' project index, design mode, Np and the Canadian database flag; every array below is
        ' indexed in step with these.
        UpdateBeamListFromDataBase_ARRAY(tmpListSectionName, tmpListSectionDepth, tmpListSectionWeight, tmpListSectionSxx, ListSectionType, _
                                Index_PNo, UnitConversions.IsDesignMode, col_SteelMembers, Np, UnitConversions.ReadCanadianSteelMemberDatabase, tmp_DesiredLoads)

        Dim i_SectionsCount As Integer

        ' i_SectionsCount is the upper bound of the name array, not a count, and the loops below
        ' run up to it inclusively.
        i_SectionsCount = tmpListSectionName.GetUpperBound(BinaryResources.GetInt(1))

        ' An empty name in the start slot is filled by moving the last entry of all five arrays
        ' into it, and every array is then shortened by one so that no blank section reaches the
        ' analysis.
        If tmpListSectionName(BinaryResources.GetInt(1)) = "" Then
            tmpListSectionName(BinaryResources.GetInt(1)) = tmpListSectionName(i_SectionsCount)
            tmpListSectionDepth(BinaryResources.GetInt(1)) = tmpListSectionDepth(i_SectionsCount)
            tmpListSectionWeight(BinaryResources.GetInt(1)) = tmpListSectionWeight(i_SectionsCount)
            tmpListSectionSxx(BinaryResources.GetInt(1)) = tmpListSectionSxx(i_SectionsCount)
            ListSectionType(BinaryResources.GetInt(1)) = ListSectionType(i_SectionsCount)

            i_SectionsCount = i_SectionsCount - BinaryResources.GetInt(0)

            ReDim Preserve tmpListSectionName(i_SectionsCount)
            ReDim Preserve tmpListSectionDepth(i_SectionsCount)
            ReDim Preserve tmpListSectionWeight(i_SectionsCount)
            ReDim Preserve tmpListSectionSxx(i_SectionsCount)
            ReDim Preserve ListSectionType(i_SectionsCount)
        End If
        Dim tmpMinAxialLoad As Double

        ' The modulus screen runs only when MomentX differs from the resource value; otherwise
        ' every loaded section stays a candidate.
        If BaseForces.MomentX <> BinaryResources.GetDouble(8) Then
            ' The required modulus is MomentX times a resource factor, divided by the product of
            ' the group's material stress entry, myCivil.Width and myCivil.Height, then scaled by
            ' a resource value over myCivil.Span; each section's Sxx is compared with the result.
            tmpMinAxialLoad = BinaryResources.GetDouble(17) * BaseForces.MomentX / (MySteelBeam_Steel(Index_GroupNo).Stresses(BinaryResources.GetInt(1)) * myCivil.Width * myCivil.Height)
            ' (Sxxreq  = Mxx / (0.9 * fy))
            tmpMinAxialLoad = tmpMinAxialLoad * (BinaryResources.GetDouble(9) / myCivil.Span)

            ' The walk runs from the top index down, so removing an item does not shift the
            ' indices that are still to be visited.
            For i = i_SectionsCount To BinaryResources.GetInt(1) Step -1
                If tmpListSectionSxx(i) < tmpMinAxialLoad Then
                    ' Only the name array shrinks here; depth and weight are rewritten for each
                    ' candidate in the loop below, which lines them up again with the surviving
                    ' names.
                    GeometryHelpers.Array_RemoveItem(tmpListSectionName, i)
                End If
            Next
        End If
        ' The bound is read again from the names, so every per-candidate array below is sized to
        ' the sections that survived the screen.
        i_SectionsCount = tmpListSectionName.GetUpperBound(BinaryResources.GetInt(1))


        ' These arrays run parallel to the names: slot kk always holds the same section's original
        ' name, properties, forces and check record.
        Dim tmpMyOriginalName(i_SectionsCount) As String
        Dim MySteelBeam(i_SectionsCount) As SteelBeamSection
        Dim sub_CalcSect_SHAhority(i_SectionsCount) As BeamCheckData
        Dim tmpListSectionSh(i_SectionsCount) As Double
        Dim tmpListSectionRem(i_SectionsCount) As Boolean
        Dim mysteelBaseForce(i_SectionsCount) As BeamLoadFunctions.BeamLoad
        Dim List_MyLoadCase(i_SectionsCount) As Integer

        Dim mysteelBaseForce_ListSect(i_SectionsCount) As Integer


        For kk = BinaryResources.GetInt(1) To i_SectionsCount

            mysteelBaseForce_ListSect(kk) = kk

            ' Every candidate is tagged with the same Index_GroupNo, the index that also picks the
            ' material stress used in the screen above.
            List_MyLoadCase(kk) = Index_GroupNo

            ' The properties for each surviving name are read back from the database into that
            ' candidate's own SteelBeamSection slot.
            GetSteelBeamFromDataBaseNew(tmpListSectionName(kk), MySteelBeam(kk), UnitConversions.IsDesignMode, Np, CBool(BinaryResources.GetInt(1)))

            ' For sections whose Type is not GetInt(2), area is rebuilt from the plate sizes: a
            ' flange term of tf times bf, plus the web thickness tw over the depth less the flange
            ' thicknesses, with both flange terms scaled by the same resource factor.
            If MySteelBeam(kk).Type <> BinaryResources.GetInt(2) Then

                Dim area As Double

                area = BinaryResources.GetDouble(11) * MySteelBeam(kk).tf * MySteelBeam(kk).bf + (MySteelBeam(kk).D - BinaryResources.GetDouble(11) * MySteelBeam(kk).tf) * MySteelBeam(kk).tw

                ' The rebuilt area replaces the tabulated A only when, once scaled by a resource
                ' factor, it exceeds A; otherwise the database value is kept.
                If (area * BinaryResources.GetDouble(155)) > MySteelBeam(kk).A Then
                    MySteelBeam(kk).A = area
                End If
            End If

            ' The catalogue name is kept here because the name array is overwritten with a numeric
            ' label further down, and the final selection reads its names from this copy.
            tmpMyOriginalName(kk) = tmpListSectionName(kk)

            '''''''''''set base forces
            mysteelBaseForce(kk).MomentX = BaseForces.MomentX
            mysteelBaseForce(kk).MomentY = BaseForces.MomentY
            mysteelBaseForce(kk).AxialForce = BaseForces.AxialForce
            mysteelBaseForce(kk).ShearX = BaseForces.ShearX
            mysteelBaseForce(kk).ShearY = BaseForces.ShearY
            mysteelBaseForce(kk).AxialForce = BaseForces.AxialForce
            '''''''''''set base forces

            sub_CalcSect_SHAhority(kk).Ltotal = sub_CalcSect.Ltotal
            ' The shared geometry, bracing, code and capacity fields are copied into each
            ' candidate's own check record, so the StressCheck that the scan later reads belongs
            ' to that candidate alone.
            sub_CalcSect_SHAhority(kk).Ly = sub_CalcSect.Ly
            sub_CalcSect_SHAhority(kk).Lx = sub_CalcSect.Lx

            sub_CalcSect_SHAhority(kk).Lb = sub_CalcSect.Lb
            sub_CalcSect_SHAhority(kk).Kx = sub_CalcSect.Kx
            sub_CalcSect_SHAhority(kk).Ky = sub_CalcSect.Ky
            sub_CalcSect_SHAhority(kk).IsSwayFrame = sub_CalcSect.IsSwayFrame
            sub_CalcSect_SHAhority(kk).GoverningClause = sub_CalcSect.GoverningClause
            sub_CalcSect_SHAhority(kk).CheckCode = sub_CalcSect.CheckCode
            sub_CalcSect_SHAhority(kk).IsBraced = sub_CalcSect.IsBraced
            sub_CalcSect_SHAhority(kk).AppliedLoad = sub_CalcSect.AppliedLoad
            sub_CalcSect_SHAhority(kk).PhiFactor = sub_CalcSect.PhiFactor
            sub_CalcSect_SHAhority(kk).Eccentricity = sub_CalcSect.Eccentricity
            sub_CalcSect_SHAhority(kk).FlexuralCapacity = sub_CalcSect.FlexuralCapacity
            sub_CalcSect_SHAhority(kk).ShearCapacity = sub_CalcSect.ShearCapacity

            ' Rotation follows the base beam, so every candidate is checked in the same
            ' orientation as the member it would replace.
            MySteelBeam(kk).Rotation = BaseBeam.Rotation
            '''''''''''set correct sub calcsect
            '''''''''''set G; due to UDL load
            If sub_CalcSect.IsSwayFrame = True Then
                ' The self-weight load handed to DL_Moments is the candidate's own W times
                ' myCivil.Radius and My_LDFactor, so a heavier section carries more load; for
                ' example, W 50, Radius 2 and factor 1.2 give 120.
                DL_Moments(sub_CalcSect_SHAhority(kk), MySteelBeam(kk).W * myCivil.Radius * My_LDFactor, mysteelBaseForce(kk).Offset, mysteelBaseForce(kk).Spacing)
            End If
            '''''''''''set G; due to UDL load
            ''''''''''''make SectionDatabaseInfo

            tmpListSectionWeight(kk) = MySteelBeam(kk).W
            ' Weight and depth are refreshed from the loaded section, so the weight comparison and
            ' the depth tests later read values that match this slot.
            tmpListSectionDepth(kk) = MySteelBeam(kk).D
            ' The working name is the index followed by a slice of the original name, taken with a
            ' resource start and length; String.Substring throws if the original name is shorter
            ' than that slice.
            MySteelBeam(kk).Name = kk & tmpMyOriginalName(kk).Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(3))

            tmpListSectionName(kk) = MySteelBeam(kk).Name

            ' DES gets the same working label, so the analysis sees the indexed name rather than
            ' the catalogue name.
            MySteelBeam(kk).DES = MySteelBeam(kk).Name

            MySteelBeam(kk).IsFlat = BaseBeam.IsFlat


            '''''''''create current model

            tmpListSectionName(kk) = CStr(kk + BinaryResources.GetInt(0))

        Next

        Dim tmpListMessages() As String = Nothing
        Dim tmpListPassed() As Boolean = Nothing
        Dim tmpListFormulas() As FormulaFormatting.FractionBuilder = Nothing

        ' All candidates are analysed in one call. The scan below reads each check record's
        ' StressCheck, which this method never assigns, so the scan depends on the values this
        ' call leaves in sub_CalcSect_SHAhority.
        MyEnvelopeLoad.Analyze_SteelBeamsMultiple(MySteelBeam, mysteelBaseForce, sub_CalcSect_SHAhority, tmpListMessages, mySteelBeam_Param, myCivil.UnitSystem, _
                                                  List_MyLoadCase, CBool(BinaryResources.GetInt(1)), tmpListPassed, tmpListFormulas, MySteelBeam_Steel, myCivil)
        'Critical case

        Dim SelectedSh As Double = BinaryResources.GetDouble(252)

        ' SheetInx stays -1 until a qualifying candidate passes the weight comparison against
        ' SelectedSh, which is seeded from a resource value; that outcome decides between offering
        ' a choice and showing the message box.
        Dim SheetInx As Integer = -1
        ' ModeS is the upper bound of the check records, the same bound as i_SectionsCount in this
        ' overload.
        Dim ModeS As Integer = sub_CalcSect_SHAhority.GetUpperBound(BinaryResources.GetInt(1))
        Dim NewCounter As Integer = -1

        Dim TmpListSh_Res() As Integer
        Dim TmpListSh_Area() As Double
        Dim TmpList_Sections() As String
        Dim LimitSectionDepth As Double
        Dim LimitSectionDepthAuto As Double
        ' With ShowMsg False, the depth tests apply only when CheckSize is True; with ShowMsg
        ' True, the window limits are first computed from BaseBeam.D and the depth tests always
        ' apply.
        If ShowMsg = False Then

            If CheckSize = False Then
                ''''''''''sorted section based on ws/l
                For i = BinaryResources.GetInt(1) To ModeS
                    ' A candidate qualifies when both comparisons of StressCheck against resource
                    ' values hold and its Type matches the base beam, so sections of other types
                    ' never enter the list.
                    If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) And MySteelBeam(i).Type = BaseBeam.Type Then
                        ' Each qualifying candidate is appended to three growing lists (its
                        ' candidate index, its area and a display label), which stay parallel
                        ' through the sort and the dialog.
                        NewCounter += BinaryResources.GetInt(0)
                        ReDim Preserve TmpListSh_Res(NewCounter)
                        ReDim Preserve TmpListSh_Area(NewCounter)
                        ReDim Preserve TmpList_Sections(NewCounter)
                        TmpListSh_Res(NewCounter) = i
                        TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                        ' The label joins the catalogue name, a decoded separator and StressCheck
                        ' rounded to GetInt(2) places.
                        TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 59318) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))
                        Try

                            ' The <= lets a later candidate of equal weight take over, so with
                            ' weights 30, 25, 25 in scan order SheetInx ends on the third; any
                            ' exception in the comparison is swallowed and leaves SheetInx as it
                            ' was.
                            If tmpListSectionWeight(i) <= SelectedSh Then
                                SelectedSh = tmpListSectionWeight(i)
                                SheetInx = i
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Else
                For i = BinaryResources.GetInt(1) To ModeS
                    ' This branch puts the two depth tests and the type test ahead of the stress
                    ' tests, then builds the lists and tracks the lightest candidate exactly as
                    ' the branch above does.
                    If (If(Not (tmpListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (tmpListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) And MySteelBeam(i).Type = BaseBeam.Type Then
                        If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) Then
                            NewCounter += BinaryResources.GetInt(0)
                            ReDim Preserve TmpListSh_Res(NewCounter)
                            ReDim Preserve TmpListSh_Area(NewCounter)
                            ReDim Preserve TmpList_Sections(NewCounter)
                            TmpListSh_Res(NewCounter) = i
                            TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                            TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 59318) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))
                            Try
                                If tmpListSectionWeight(i) <= SelectedSh Then
                                    SelectedSh = tmpListSectionWeight(i)
                                    SheetInx = i
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Next
            End If

        Else

            ' For example, BaseBeam.D 400 with LessThan 50 and MoreThan 100 gives limits of 350
            ' and 500, the bounds used by the depth tests below.
            LimitSectionDepth = BaseBeam.D - LessThan
            LimitSectionDepthAuto = BaseBeam.D + MoreThan

            ' CheckSize is a ByVal parameter, so this assignment does not reach the caller.
            CheckSize = CBool(BinaryResources.GetInt(0))

            For i = BinaryResources.GetInt(1) To ModeS
                ' Here a candidate must pass the depth tests against the window, match the base
                ' type and pass the stress tests before it joins the lists.
                If (If(Not (tmpListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (tmpListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) And MySteelBeam(i).Type = BaseBeam.Type Then
                    If (If(Not (tmpListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (tmpListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) Then
                        If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) Then
                            NewCounter += BinaryResources.GetInt(0)
                            ReDim Preserve TmpListSh_Res(NewCounter)
                            ReDim Preserve TmpListSh_Area(NewCounter)
                            ReDim Preserve TmpList_Sections(NewCounter)
                            TmpListSh_Res(NewCounter) = i
                            TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                            TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 59318) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))

                            Try
                                ' As in the other branches, ties in weight go to the later
                                ' candidate.
                                If tmpListSectionWeight(i) <= SelectedSh Then
                                    SelectedSh = tmpListSectionWeight(i)
                                    SheetInx = i
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next
        End If

        Dim TmpList_SectionByWeight() As String = Nothing
        Dim SelectedSectionName As String


        ' A choice is offered only when the weight scan picked a candidate; otherwise the message
        ' box is shown and BaseBeam and sub_CalcSect are left untouched.
        If SheetInx >= BinaryResources.GetInt(1) Then

            ' With AutoSelectSection True, the sort and the dialog are skipped and the candidate
            ' at index GetInt(1) is taken directly, whatever the weight scan picked.
            If AutoSelectSection = False Then
                Dim SortDirection As Boolean = CBool(BinaryResources.GetInt(1))

                ' SortListRedesignList receives the three parallel lists, a resource mode, myCivil
                ' and the direction flag, and returns the ordered labels in
                ' TmpList_SectionByWeight for the dialog.
                SortListRedesignList(TmpListSh_Area, TmpListSh_Res, TmpList_Sections, BinaryResources.GetInt(21), myCivil, TmpList_SectionByWeight, SortDirection)

                Beep()
                ' The dialog gets the index and area lists with the ordered labels, plus SelectInx
                ' and MsgCase, and its MyVAL is read right after construction.
                Dim ViewWindow As New HelixPile.FRM_OptimizeSlabsSelect(TmpListSh_Res, TmpListSh_Area, TmpList_SectionByWeight, SelectInx, MsgCase)

                ' A MyVAL below GetInt(1) ends the call with the same resource flag that Modified
                ' started from, so BaseBeam and sub_CalcSect keep their values.
                If ViewWindow.MyVAL < BinaryResources.GetInt(1) Then Return CBool(BinaryResources.GetInt(1))

                ' MyVAL is a position in the offered list, and TmpListSh_Res maps it back to the
                ' candidate index that every per-candidate array uses.
                SheetInx = TmpListSh_Res(ViewWindow.MyVAL)
            Else
                SheetInx = BinaryResources.GetInt(1)
            End If

            If SheetInx >= BinaryResources.GetInt(1) Then
                ''''sorted section based on ws/l

                sub_CalcSect = sub_CalcSect_SHAhority(SheetInx)

                ' The chosen check record has just gone back to the caller through the ByRef
                ' sub_CalcSect, and the catalogue name is taken from tmpMyOriginalName, not from
                ' the working label.
                SelectedSectionName = tmpMyOriginalName(SheetInx)

                ' Type and colour come from the base beam, so the replacement keeps the member's
                ' type and display colour while taking the candidate's dimensions and properties.
                MySteelBeam(SheetInx).Type = BaseBeam.Type

                MySteelBeam(SheetInx).Section = SelectedSectionName

                MySteelBeam(SheetInx).MyColor = BaseBeam.MyColor

                ' BaseBeam is ByRef, so the caller sees the chosen section; Section, DES and Name
                ' are then set to the catalogue name, replacing the indexed label used during
                ' analysis.
                BaseBeam = MySteelBeam(SheetInx)
                BaseBeam.Section = SelectedSectionName

                BaseBeam.DES = SelectedSectionName
                BaseBeam.Name = SelectedSectionName
                ' This is the only place where Modified changes in this overload.
                Modified = CBool(BinaryResources.GetInt(0))
            End If

        Else
            ' The message text and title are decoded resource strings, and the box style comes
            ' from a resource value.
            Dim msg1 As String = TextDecoder.Decode("", 63481)

            MsgBox(msg1, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 60342))
        End If

        Return Modified
    End Function
    Public Function Optimize_Steel_Beam(ByRef BaseBeam As SteelBeamSection, ByRef BaseForces As BeamLoadFunctions.BeamLoad, ByRef sub_CalcSect As BeamCheckData, ByRef ListSteelBeams As List(Of SteelBeamSection), _
    ByRef mySteelBeam_Param As SteelCodes.SteelCode, ByVal ShowMsg As Boolean, ByVal CheckSize As Boolean, _
    ByVal MoreThan As Double, ByVal LessThan As Double, ByVal Np As Integer, ByRef myCivil As ProjectInfoHelper.ProjectInfo2, ByRef Index_PNo As Integer, _
    ByRef Index_GroupNo As Integer, ByRef My_LDFactor As Double, ByRef SelectInx As Integer, ByRef MsgCase As String, _
    ByRef MySteelBeam_Steel As MaterialRoutines.Material(), Optional ByVal LoadList As List(Of Double) = Nothing, Optional ByVal DefinedLength As Double = -1) As Boolean

        ' These lists mirror the caller's ListSteelBeams in order (DES as the name, then D, W, Sxx
        ' and Standard), one entry per section.
        Dim tmpMemberName As New List(Of String)
        Dim myListSectionDepth As New List(Of Double)
        Dim myListSectionWeight As New List(Of Double)
        Dim myListSectionSxx As New List(Of Double)
        Dim myListSectionStandard As New List(Of Integer)

        Dim tmpSectionName As String

        Dim Modified As Boolean = CBool(BinaryResources.GetInt(1))

        Dim LimitSectionDepth As Double
        Dim LimitSectionDepthAuto As Double

        Dim MyEnvelopeLoad As New SteelDesignChecks.BeamChecker

        Dim sub_Type As Integer = BaseBeam.Type


        Dim col_SteelMembers As Integer

        If sub_Type = BinaryResources.GetInt(2) Then
            col_SteelMembers = -1
        End If

        Dim tmp_DesiredLoads As List(Of Double)
        Dim i As Integer

        If Not LoadList Is Nothing Then
            tmp_DesiredLoads = New List(Of Double)
            For i = BinaryResources.GetInt(1) To LoadList.Count - BinaryResources.GetInt(0)
                tmp_DesiredLoads.Add(LoadList(i) * myCivil.Scale)
            Next
        End If

        ' ListSelected holds one flag per section, first set to a resource value; the modulus
        ' screen switches low-Sxx entries to a second resource value, and only entries whose flag
        ' is True are analysed.
        Dim ListSelected As New List(Of Boolean)
        Dim ListIndex As New List(Of Integer)

        ' CounterSection numbers the entries in list order into ListIndex, alongside the other
        ' lists.
        Dim CounterSection As Integer = -1
        For Each mySteelSect As SteelBeamSection In ListSteelBeams
            CounterSection += BinaryResources.GetInt(0)

            ListIndex.Add(CounterSection)

            tmpMemberName.Add(mySteelSect.DES)
            myListSectionDepth.Add(mySteelSect.D)
            myListSectionWeight.Add(mySteelSect.W)
            myListSectionSxx.Add(mySteelSect.Sxx)
            myListSectionStandard.Add(mySteelSect.Standard)
            ListSelected.Add(CBool(BinaryResources.GetInt(0)))

        Next

        Dim Nst As Integer = tmpMemberName.Count - BinaryResources.GetInt(0)

        ' The same blank-first-name repair as in the database overload, done here by removing list
        ' items instead of resizing arrays.
        If tmpMemberName(BinaryResources.GetInt(1)) = "" Then
            tmpMemberName(BinaryResources.GetInt(1)) = tmpMemberName(Nst)
            myListSectionDepth(BinaryResources.GetInt(1)) = myListSectionDepth(Nst)
            myListSectionWeight(BinaryResources.GetInt(1)) = myListSectionWeight(Nst)
            myListSectionSxx(BinaryResources.GetInt(1)) = myListSectionSxx(Nst)
            myListSectionStandard(BinaryResources.GetInt(1)) = myListSectionStandard(Nst)


            tmpMemberName.RemoveAt(Nst)
            myListSectionDepth.RemoveAt(Nst)
            myListSectionWeight.RemoveAt(Nst)
            myListSectionSxx.RemoveAt(Nst)
            myListSectionStandard.RemoveAt(Nst)

        End If
        Dim tmpMinAxialLoad As Double

        ' The screen formula matches the first overload, but a failing section is flagged in
        ' ListSelected instead of being removed, so every list keeps its length and indices.
        If BaseForces.MomentX <> BinaryResources.GetDouble(8) Then
            tmpMinAxialLoad = BinaryResources.GetDouble(17) * BaseForces.MomentX / (MySteelBeam_Steel(Index_GroupNo).Stresses(BinaryResources.GetInt(1)) * myCivil.Width * myCivil.Height)
            ' (Sxxreq  = Mxx / (0.9 * fy))
            tmpMinAxialLoad = tmpMinAxialLoad * (BinaryResources.GetDouble(9) / myCivil.Span)

            For i = Nst To BinaryResources.GetInt(1) Step -1
                If myListSectionSxx(i) < tmpMinAxialLoad Then
                    ListSelected(i) = CBool(BinaryResources.GetInt(1))
                End If
            Next
        End If

        ' Nst is read again; no entry was removed since it was first taken, so it keeps the same
        ' value.
        Nst = tmpMemberName.Count - BinaryResources.GetInt(0)

        ' The arrays are sized for every listed section, filled only for the selected entries, and
        ' trimmed after the loop.
        Dim tmpMyOriginalName(Nst) As String
        Dim MySteelBeam(Nst) As SteelBeamSection
        Dim sub_CalcSect_SHAhority(Nst) As BeamCheckData
        Dim tmpListSectionSh(Nst) As Double
        Dim tmpListSectionRem(Nst) As Boolean
        Dim mysteelBaseForce(Nst) As BeamLoadFunctions.BeamLoad
        Dim List_MyLoadCase(Nst) As Integer



        Dim mysteelBaseForce_ListSect(Nst) As Integer
        Dim k As Integer = -1

        ' kk walks the full lists while k is the slot for the next selected entry, so selected
        ' sections are packed together in list order and every per-candidate write below goes to
        ' k.
        For kk = BinaryResources.GetInt(1) To Nst
            If ListSelected(kk) = True Then
                k = k + BinaryResources.GetInt(0)
                mysteelBaseForce_ListSect(k) = k
                List_MyLoadCase(k) = Index_GroupNo
                ' Unlike the database overload, the section comes straight from ListSteelBeams,
                ' with no database read.
                MySteelBeam(k) = ListSteelBeams(kk)

                If MySteelBeam(k).Type <> BinaryResources.GetInt(2) Then

                    Dim area As Double = BinaryResources.GetDouble(11) * MySteelBeam(k).tf * MySteelBeam(k).bf + (MySteelBeam(k).D - BinaryResources.GetDouble(11) * MySteelBeam(k).tf) * MySteelBeam(k).tw

                    If (area * BinaryResources.GetDouble(155)) > MySteelBeam(k).A Then
                        MySteelBeam(k).A = area
                    End If
                End If

                tmpMyOriginalName(k) = tmpMemberName(kk)
                mysteelBaseForce(k).MomentX = BaseForces.MomentX
                mysteelBaseForce(k).MomentY = BaseForces.MomentY
                mysteelBaseForce(k).AxialForce = BaseForces.AxialForce
                mysteelBaseForce(k).ShearX = BaseForces.ShearX
                mysteelBaseForce(k).ShearY = BaseForces.ShearY
                mysteelBaseForce(k).AxialForce = BaseForces.AxialForce

                sub_CalcSect_SHAhority(k).Ltotal = sub_CalcSect.Ltotal
                sub_CalcSect_SHAhority(k).Ly = sub_CalcSect.Ly
                sub_CalcSect_SHAhority(k).Lx = sub_CalcSect.Lx

                sub_CalcSect_SHAhority(k).Lb = sub_CalcSect.Lb
                sub_CalcSect_SHAhority(k).Kx = sub_CalcSect.Kx
                sub_CalcSect_SHAhority(k).Ky = sub_CalcSect.Ky
                sub_CalcSect_SHAhority(k).IsSwayFrame = sub_CalcSect.IsSwayFrame
                sub_CalcSect_SHAhority(k).GoverningClause = sub_CalcSect.GoverningClause
                sub_CalcSect_SHAhority(k).CheckCode = sub_CalcSect.CheckCode
                sub_CalcSect_SHAhority(k).IsBraced = sub_CalcSect.IsBraced
                sub_CalcSect_SHAhority(k).AppliedLoad = sub_CalcSect.AppliedLoad
                sub_CalcSect_SHAhority(k).PhiFactor = sub_CalcSect.PhiFactor
                sub_CalcSect_SHAhority(k).Eccentricity = sub_CalcSect.Eccentricity
                sub_CalcSect_SHAhority(k).FlexuralCapacity = sub_CalcSect.FlexuralCapacity
                sub_CalcSect_SHAhority(k).ShearCapacity = sub_CalcSect.ShearCapacity

                MySteelBeam(k).Rotation = BaseBeam.Rotation

                '''''''''''set correct sub calcsect
                '''''''''''set G; due to UDL load
                If sub_CalcSect.IsSwayFrame = True Then
                    ' As in the first overload, the candidate's own W times Radius and My_LDFactor
                    ' sets the self-weight load, so each section is checked under its own weight.
                    DL_Moments(sub_CalcSect_SHAhority(k), MySteelBeam(k).W * myCivil.Radius * My_LDFactor, mysteelBaseForce(k).Offset, mysteelBaseForce(k).Spacing)

                End If
                '''''''''''set G; due to UDL load


                ''''''''''''make SectionDatabaseInfo
                myListSectionWeight(k) = MySteelBeam(k).W
                ' Writing weight and depth at k rather than kk realigns these lists with the
                ' packed arrays, which the weight and depth tests later read by the same index.
                myListSectionDepth(k) = MySteelBeam(k).D
                ' The working label is k followed by a resource-sized slice of the catalogue name;
                ' Substring throws if the name is too short.
                MySteelBeam(k).Name = k.ToString & tmpMyOriginalName(k).Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(3))

                tmpMemberName(k) = MySteelBeam(k).Name

                MySteelBeam(k).DES = MySteelBeam(k).Name
                MySteelBeam(k).IsFlat = BaseBeam.IsFlat

                '''''''''create current model

                tmpMemberName(k) = CStr(k + BinaryResources.GetInt(0))
            End If

        Next

        ' When fewer entries were selected than listed, the three arrays that the analysis
        ' receives are trimmed to k, so the analysis and ModeS cover only the filled slots.
        If k < Nst Then
            Nst = k
            ReDim Preserve MySteelBeam(Nst)
            ReDim Preserve mysteelBaseForce(Nst)
            ReDim Preserve sub_CalcSect_SHAhority(Nst)

        End If
        'Critical case

        Dim tmpListMessages() As String = Nothing
        Dim tmpListPassed() As Boolean = Nothing
        Dim tmpListFormulas() As FormulaFormatting.FractionBuilder = Nothing

        ' All packed candidates are analysed together; the scans below read the StressCheck values
        ' this call leaves in each record.
        MyEnvelopeLoad.Analyze_SteelBeamsMultiple(MySteelBeam, mysteelBaseForce, sub_CalcSect_SHAhority, tmpListMessages, mySteelBeam_Param, myCivil.UnitSystem, _
                                                  List_MyLoadCase, CBool(BinaryResources.GetInt(1)), tmpListPassed, tmpListFormulas, MySteelBeam_Steel, myCivil)

        Dim SelectedSh As Double = BinaryResources.GetDouble(252)


        Dim SheetInx As Integer = -1
        Dim ModeS As Integer = sub_CalcSect_SHAhority.GetUpperBound(BinaryResources.GetInt(1))
        Dim NewCounter As Integer = -1

        Dim TmpListSh_Res() As Integer
        Dim TmpListSh_Area() As Double
        Dim TmpList_Sections() As String
        If ShowMsg = False Then

            If CheckSize = False Then
                '''''''''sorted section based on ws/l

                For i = BinaryResources.GetInt(1) To ModeS
                    ' This uses the same stress and type tests as the first overload; the label
                    ' separator is decoded from a different resource id.
                    If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) And MySteelBeam(i).Type = BaseBeam.Type Then
                        NewCounter += BinaryResources.GetInt(0)
                        ReDim Preserve TmpListSh_Res(NewCounter)
                        ReDim Preserve TmpListSh_Area(NewCounter)
                        ReDim Preserve TmpList_Sections(NewCounter)
                        TmpListSh_Res(NewCounter) = i
                        TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                        TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 60559) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))
                        Try
                            ' Ties in weight go to the later candidate, and exceptions here are
                            ' swallowed as in the first overload.
                            If myListSectionWeight(i) <= SelectedSh Then
                                SelectedSh = myListSectionWeight(i)
                                SheetInx = i
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Else
                For i = BinaryResources.GetInt(1) To ModeS
                    ' This branch requires the depth tests and the type match before the stress
                    ' tests, then lists the candidate as in the branch above.
                    If (If(Not (myListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (myListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) And MySteelBeam(i).Type = BaseBeam.Type Then
                        If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) Then
                            NewCounter += BinaryResources.GetInt(0)
                            ReDim Preserve TmpListSh_Res(NewCounter)
                            ReDim Preserve TmpListSh_Area(NewCounter)
                            ReDim Preserve TmpList_Sections(NewCounter)
                            TmpListSh_Res(NewCounter) = i
                            TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                            TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 60559) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))
                            Try
                                If myListSectionWeight(i) <= SelectedSh Then
                                    SelectedSh = myListSectionWeight(i)
                                    SheetInx = i
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Next
            End If
        Else

            ' The depth window is built from BaseBeam.D, LessThan and MoreThan as in the first
            ' overload, for example 400, 50 and 100 giving 350 to 500.
            LimitSectionDepth = BaseBeam.D - LessThan
            LimitSectionDepthAuto = BaseBeam.D + MoreThan
            CheckSize = CBool(BinaryResources.GetInt(0))

            For i = BinaryResources.GetInt(1) To ModeS
                If (If(Not (myListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (myListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) And MySteelBeam(i).Type = BaseBeam.Type Then
                    If (If(Not (myListSectionDepth(i) >= LimitSectionDepth), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (myListSectionDepth(i) <= LimitSectionDepthAuto), 1, 0) = BinaryResources.GetInt(1)) Then
                        If (If(Not (sub_CalcSect_SHAhority(i).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) And (sub_CalcSect_SHAhority(i).StressCheck > BinaryResources.GetDouble(8)) Then
                            NewCounter += BinaryResources.GetInt(0)
                            ReDim Preserve TmpListSh_Res(NewCounter)
                            ReDim Preserve TmpListSh_Area(NewCounter)
                            ReDim Preserve TmpList_Sections(NewCounter)
                            TmpListSh_Res(NewCounter) = i
                            TmpListSh_Area(NewCounter) = MySteelBeam(i).A
                            TmpList_Sections(NewCounter) = tmpMyOriginalName(i) & TextDecoder.Decode("", 60559) & Math.Round(sub_CalcSect_SHAhority(i).StressCheck, BinaryResources.GetInt(2))

                            Try
                                If myListSectionWeight(i) <= SelectedSh Then
                                    SelectedSh = myListSectionWeight(i)
                                    SheetInx = i
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next
        End If

        Dim TmpList_SectionByWeight() As String = Nothing


        ' This overload has no automatic pick: whenever a candidate qualified, the sorted list is
        ' offered in the dialog.
        If SheetInx >= BinaryResources.GetInt(1) Then


            Dim SortDirection As Boolean = CBool(BinaryResources.GetInt(1))

            SortListRedesignList(TmpListSh_Area, TmpListSh_Res, TmpList_Sections, BinaryResources.GetInt(21), myCivil, TmpList_SectionByWeight, SortDirection)


            Beep()
            Dim ViewWindow As New HelixPile.FRM_OptimizeSlabsSelect(TmpListSh_Res, TmpListSh_Area, TmpList_SectionByWeight, SelectInx, MsgCase)
            ' Cancelling or choosing nothing returns Modified, which still holds its initial
            ' resource value here.
            If ViewWindow.MyVAL < BinaryResources.GetInt(1) Then Return Modified
            SheetInx = TmpListSh_Res(ViewWindow.MyVAL)
            If SheetInx >= BinaryResources.GetInt(1) Then
                ''''sorted section based on ws/l
                sub_CalcSect = sub_CalcSect_SHAhority(SheetInx)

                ' tmpSectionName is local in this overload, so the chosen name reaches the caller
                ' only through BaseBeam's Section, DES and Name.
                tmpSectionName = tmpMyOriginalName(SheetInx)

                MySteelBeam(SheetInx).Type = BaseBeam.Type

                MySteelBeam(SheetInx).Section = tmpSectionName

                MySteelBeam(SheetInx).MyColor = BaseBeam.MyColor

                ' BaseBeam is ByRef, so the caller receives the chosen candidate with the base
                ' type and colour and the catalogue name restored.
                BaseBeam = MySteelBeam(SheetInx)

                BaseBeam.Section = tmpSectionName

                BaseBeam.DES = tmpSectionName
                BaseBeam.Name = tmpSectionName
                Modified = CBool(BinaryResources.GetInt(0))
            End If

        Else
            ' Both message strings come from resource ids that differ from the first overload's.
            Dim msg1 As String = TextDecoder.Decode("", 60729)

            MsgBox(msg1, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 63170))
        End If


        ' Modified changes only when a section was chosen and written into BaseBeam.
        Return Modified
    End Function
End Module
