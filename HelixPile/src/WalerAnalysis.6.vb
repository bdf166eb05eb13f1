Partial Module WalerAnalysis
    ''' <summary>
    ''' Class holds data for each strut
    ''' </summary>
    Partial Public Class Waler
#Region "Constant"
        ''' <summary>
        ''' Constant value for each strut wall friction calculation method
        ''' </summary>
#End Region
#Region "value changed by workflow"
#End Region
#Region "Value Enter By user"
#Region "Type of Loads"
#End Region
#End Region
#Region "Defined values as input then work flow will changed"

#End Region
        ''' <summary>
        ''' Read the strut from the saved project text
        ''' </summary>
        Public Sub FromString(ByRef Data As String, ByRef Position As Integer, ByRef Separator As String, ByRef Version As Double, ByRef Project As CountryLookup.ProjectModel)
            ' Parses one waler record starting at Position and leaves Position just after the last
            ' field read, so the caller can continue from there. The opening fields are located by
            ' hand with IndexOf and Substring, and later fields go through
            ' UnitConversions.GetTextToCharNew. Because consecutive calls share Position, each
            ' call must leave it past the value it returned. A missing delimiter makes IndexOf
            ' return -1 and Substring throw, so the read ends with an exception.
            Dim Index As Integer = Data.IndexOf(Separator, Position)
            Dim StageCount, i As Integer
            ' Each field is the text between Position and the next separator. Position then moves
            ' by the field length plus one, stepping over a single-character separator.
            Dim Temp As String = Data.Substring(Position, Index - Position)
            Name = Temp
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            Elevation = CDbl(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            UseWallSegment = CBool(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            SP_Index = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            WL_Index = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            WP_Index = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            WS_Index = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            AutoZ = CBool(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            StartPT.NodeIndex = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            EndPT.NodeIndex = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            StartRestraintMode = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            EndRestraintMode = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            StartRestraintPosition = CInt(Temp)
            Position = Position + Temp.Length + 1
            Index = Data.IndexOf(Separator, Position)
            Temp = Data.Substring(Position, Index - Position)
            StartRestraintValue = CInt(Temp)
            Position = Position + Temp.Length + 1
            ' From the last restraint value onward, fields end at a fixed delimiter obtained from
            ' TextDecoder rather than at Separator, so these searches do not depend on the
            ' caller's separator.
            Index = Data.IndexOf(TextDecoder.Decode("", 59405), Position)
            Temp = Data.Substring(Position, Index - Position)
            EndRestraintValue = CInt(Temp)
            ' The step past the delimiter comes from BinaryResources instead of 1. It has to equal
            ' that delimiter's length, or the next search would start inside it.
            Position = Position + Temp.Length + BinaryResources.GetInt(3)
            Index = Data.IndexOf(TextDecoder.Decode("", 59405), Position)
            Temp = Data.Substring(Position, Index - Position)
            UserActive = CBool(Temp)
            Position = Position + Temp.Length + BinaryResources.GetInt(3)
            Index = Data.IndexOf(TextDecoder.Decode("", 59405), Position)
            Temp = Data.Substring(Position, Index - Position)
            ' StageCount is the upper bound ToString wrote, not a count: 2 means three flags
            ' follow. A negative value means no flags, yet IsActive still gets one element, the
            ' same as CopyTo gives a copy with no flags.
            StageCount = CInt(Temp)
            Position = Position + Temp.Length + BinaryResources.GetInt(3)
            If StageCount >= 0 Then
                ReDim IsActive(StageCount)
                For i = 0 To StageCount
                    Index = Data.IndexOf(TextDecoder.Decode("", 59405), Position)
                    Temp = Data.Substring(Position, Index - Position)
                    IsActive(i) = CBool(Temp)
                    Position = Position + Temp.Length + BinaryResources.GetInt(3)
                Next
            Else
                ReDim IsActive(0)
            End If
            ' Each versioned block below is read only when Version reaches the same
            ' BinaryResources threshold ToString used. Otherwise its fields get defaults, here -1
            ' for both waler indices.
            If Version >= BinaryResources.GetDouble(410) Then
                StartWalerIndex = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                EndWalerIndex = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                StartWalerIndex = -1
                EndWalerIndex = -1
            End If
            ' Patterns are cleared before the version check, so an older file ends with an empty
            ' list.
            LoadingPatterns.Clear()
            If Version >= BinaryResources.GetDouble(411) Then
                UseLoadingPatters = CBool(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                ' Also an upper bound: 0 reads one pattern and -1 none. Each new pattern is
                ' indexed by i right after it is added, which holds only because the list was
                ' emptied above.
                Dim PatternCount As Integer = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                If PatternCount >= 0 Then
                    For i = 0 To PatternCount
                        LoadingPatterns.Add(New LoadingPattern())
                        LoadingPatterns(i).DSindex = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                        LoadingPatterns(i).Elevation1 = CDbl(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                        LoadingPatterns(i).Elevation2 = CDbl(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                        LoadingPatterns(i).PatternIndex = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                    Next
                End If
            Else
                UseLoadingPatters = False
            End If
            ' Older files get option 0 and a default user spacing from BinaryResources.
            If Version >= BinaryResources.GetDouble(412) Then
                VerticalSpacingOption = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                VerticalSpacingUser = CDbl(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                VerticalSpacingOption = 0
                VerticalSpacingUser = BinaryResources.GetDouble(85)
            End If
            ' Components are cleared first, so an older file ends with none and WalerSectionType
            ' 0.
            HYDcomponents.Clear()
            If Version >= BinaryResources.GetDouble(413) Then
                Dim SectionType As String = UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24)))
                ' The section type is accepted either as one of two names, compared in upper case
                ' so letter case does not matter, or as a number. Any other text makes CInt throw.
                If SectionType.ToUpper() = TextDecoder.Decode("", 61422) Then
                    WalerSectionType = 1
                ElseIf SectionType.ToUpper() = TextDecoder.Decode("", 59396) Then
                    WalerSectionType = 0
                Else
                    WalerSectionType = CInt(SectionType)
                End If
                ' Another upper bound. Each HydComponent parses itself from the shared Position,
                ' with Position passed before Data, so its FromString has to stop exactly where
                ' the next component or field begins.
                Dim ComponentCount As Integer = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                If ComponentCount >= 0 Then
                    For i = 0 To ComponentCount
                        Dim Component As New HydComponent()
                        Component.FromString(Position, Data, Separator, Version)
                        HYDcomponents.Add(Component)
                    Next
                End If
            Else
                WalerSectionType = 0
            End If
            ' There is no default branch here. When Version is below this threshold, the two
            ' offsets keep whatever values the waler already held; the same applies to the
            ' connection types and fix point types further down.
            If Version >= BinaryResources.GetDouble(414) Then
                LpinOffsetEnd = CDbl(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                LpinOffsetStart = CDbl(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            End If
            If Version >= BinaryResources.GetDouble(415) Then
                EndJointUseMainType = CBool(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                EndJointUseMainType = False
            End If
            If Version >= BinaryResources.GetDouble(416) Then
                IsCapBeam = CBool(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                IsCapBeam = False
            End If
            ' Unlike the other lists this is read as a count, matching ToString: 2 reads two
            ' values and 0 reads none. LocationList is cleared only inside this block, so an older
            ' file leaves it unchanged.
            If Version >= BinaryResources.GetDouble(417) Then
                Dim LocationCount As Integer = -1
                LocationCount = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                LocationList.Clear()
                If LocationCount > 0 Then
                    Dim Value As Double
                    For i = 0 To LocationCount - 1
                        Value = CDbl(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                        LocationList.Add(Value)
                    Next
                End If
            End If
            ' This block comes after the 417 block even though its threshold is lower, because the
            ' reader must follow the text's write order, not the threshold order.
            If Version >= BinaryResources.GetDouble(402) Then
                FrictionReductionMode = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                deltaInterface = CDbl(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                FrictionReductionMode = 0
                deltaInterface = BinaryResources.GetDouble(422)
            End If
            ' Reset before the check so older files get mode 0.
            LoadAnalysisMode = 0
            If Version >= BinaryResources.GetDouble(418) Then
                LoadAnalysisMode = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            End If
            ' The connected bracing line tag is read as plain text. The two nodes are then parsed
            ' by CountryLookup.D3_StringToNode from the same Position.
            If Version >= BinaryResources.GetDouble(419) Then
                ConnectToBracingLine = CBool(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
                ConnectedBracingLineTag = UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24)))
                CountryLookup.D3_StringToNode(Data, Position, X_START, Separator)
                CountryLookup.D3_StringToNode(Data, Position, X_END, Separator)
            End If
            If Version >= BinaryResources.GetDouble(385) Then
                Tag = UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24)))
            Else
                ' Files without a saved tag get one from SetTag using the project's
                ' BearingPlateCount, so Project must not be Nothing on that path.
                SetTag(Project.BearingPlateCount)
            End If
            ' Older files get no custom angle and a default angle value from BinaryResources.
            If Version >= BinaryResources.GetDouble(396) Then
                UseCustomAngle = CBool(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                CustomAngle = CDbl(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            Else
                UseCustomAngle = False
                CustomAngle = BinaryResources.GetDouble(8)
            End If
            If Version >= BinaryResources.GetDouble(420) Then
                ConnectionTypeToStartWaler = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                ConnectionTypeToEndWaler = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            End If
            If Version >= BinaryResources.GetDouble(421) Then
                StartFixPointType = CInt(UnitConversions.GetTextToCharNew(Data, Position, Separator))
                EndFixPointType = CInt(UnitConversions.GetTextToCharNew(Data, Position, ChrW(BinaryResources.GetInt(24))))
            End If
        End Sub

        ''' <summary>
        ''' Modify unit of Section length 
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Scales every stored length by U.L and, when DoRound is set, rounds the scaled
            ' results to U.h decimal places. Scaling comes first, so rounding happens in the new
            ' units. For example, an elevation of 3.0 with U.L 3.28084 becomes 9.84252, and with
            ' U.h 2 it is rounded to 9.84.
            Elevation *= U.L
            VerticalSpacingUser *= U.L
            LpinOffsetStart *= U.L
            LpinOffsetEnd *= U.L
            If LoadingPatterns.Count <> 0 Then
                For i = 0 To LoadingPatterns.Count - 1
                    LoadingPatterns(i).Elevation1 *= U.L
                    LoadingPatterns(i).Elevation2 *= U.L
                Next
            End If
            If DoRound Then
                Elevation = Math.Round(Elevation, U.h)
                VerticalSpacingUser = Math.Round(VerticalSpacingUser, U.h)
                LpinOffsetEnd = Math.Round(LpinOffsetEnd, U.h)
                LpinOffsetStart = Math.Round(LpinOffsetStart, U.h)
                If LoadingPatterns.Count <> 0 Then
                    For i = 0 To LoadingPatterns.Count - 1
                        LoadingPatterns(i).Elevation1 = Math.Round(LoadingPatterns(i).Elevation1, U.h)
                        LoadingPatterns(i).Elevation2 = Math.Round(LoadingPatterns(i).Elevation2, U.h)
                    Next
                End If
            End If
            ' Component lengths and ranges are scaled but never rounded, even with DoRound set.
            If HYDcomponents IsNot Nothing AndAlso HYDcomponents.Count > 0 Then
                For i = 0 To HYDcomponents.Count - 1
                    HYDcomponents(i).Length *= U.L
                    HYDcomponents(i).LengthOut *= U.L
                    HYDcomponents(i).LengthTrans *= U.L
                    HYDcomponents(i).rangeMax *= U.L
                    HYDcomponents(i).rangeMin *= U.L
                Next
            End If
            ' Location values are scaled in place through the list indexer, then rounded in a
            ' second pass only when DoRound is set.
            If LocationList.Count > 0 Then
                For i = 0 To LocationList.Count - 1
                    LocationList(i) *= U.L
                Next
                If DoRound Then
                    For i = 0 To LocationList.Count - 1
                        LocationList(i) = Math.Round(LocationList(i), U.h)
                    Next
                End If
            End If
            ' Each X node is scaled by U.L, with False passed as the second argument, and is
            ' skipped when not set.
            If X_END IsNot Nothing Then
                X_END.ModifyUnits(U.L, False)
            End If
            If X_START IsNot Nothing Then
                X_START.ModifyUnits(U.L, False)
            End If
            ' OffsetFromWall is scaled on every call; only its rounding depends on DoRound.
            OffsetFromWall *= U.L

            If DoRound Then

                OffsetFromWall = Math.Round(OffsetFromWall, U.h)
            End If
        End Sub

        ''' <summary>
        ''' Get a list of waler section index from List of waler section using in this project
        ''' </summary>
        ''' <param name="WalerSections"></param>
        Public Sub GenerateListOfWaleSections(ByRef WalerSections As List(Of Waler), ByRef ArrayIndex() As Integer)
            ' Appends the WL_Index of every waler whose WalerSectionType is 0 onto ArrayIndex,
            ' keeping what it already held, then drops duplicates and values below -1. For
            ' example, existing {2} plus walers with WL_Index 2, -3 and 5 gives four entries;
            ' removing the duplicate 2 and then -3 leaves 2 and 5. A Nothing or empty waler list
            ' returns at once and leaves ArrayIndex untouched.
            If WalerSections Is Nothing OrElse WalerSections.Count = 0 Then
                Return
            End If

            ' Count starts at the current upper bound, so new entries go after existing ones. It
            ' is -1 when ArrayIndex is Nothing, so the first ReDim creates a one-element array.
            Dim Count As Integer = -1
            If ArrayIndex IsNot Nothing Then Count = ArrayIndex.GetUpperBound(0)


            For i = 0 To WalerSections.Count - 1
                '(Strut), if waler alone or combined waler with strut, temp draw strut elevation with section connected to wall
                If WalerSections(i).WalerSectionType = 0 Then

                    'Add new terms
                    Count += 1
                    ' ReDim Preserve grows the array by one per match, keeping earlier entries.
                    ReDim Preserve ArrayIndex(Count)

                    ArrayIndex(Count) = WalerSections(i).WL_Index
                End If
            Next

            'remove duplicated id
            GeometryHelpers.Array_removeDuplicates(ArrayIndex)
            If ArrayIndex IsNot Nothing Then
                'Remove -3 id (RSid=-2, no Id= -1; -3 is connected to wall)
                For i = ArrayIndex.GetUpperBound(0) To 0 Step -1
                    ' The loop walks from the end, so removing an entry does not shift positions
                    ' not yet checked. -1 itself is kept.
                    If ArrayIndex(i) < -1 Then
                        GeometryHelpers.Array_RemoveItem(ArrayIndex, i)
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Get a list of waler section index from List of waler section using in this project
        ''' </summary>
        ''' <param name="WalerSections"></param>
        Public Function GenerateListOfHYDWaleSections(ByRef WalerSections As List(Of Waler), ByRef ArrayIndex() As Integer) As Boolean
            ' Follows the same steps as GenerateListOfWaleSections but collects walers whose
            ' WalerSectionType is 1. Returns True when ArrayIndex holds an array after clean-up.
            ' If no waler matched and ArrayIndex started as Nothing, it stays Nothing and the
            ' function reaches End Function, returning the default False.
            If WalerSections Is Nothing OrElse WalerSections.Count = 0 Then
                Return False
            End If
            Dim Count As Integer = -1
            If ArrayIndex IsNot Nothing Then Count = ArrayIndex.GetUpperBound(0)

            For i = 0 To WalerSections.Count - 1
                '(Strut), if waler alone or combined waler with strut, temp draw strut elevation with section connected to wall
                If WalerSections(i).WalerSectionType = 1 Then

                    'Add new terms
                    Count += 1
                    ReDim Preserve ArrayIndex(Count)

                    ArrayIndex(Count) = WalerSections(i).WL_Index
                End If
            Next

            'remove duplicated id
            GeometryHelpers.Array_removeDuplicates(ArrayIndex)
            If ArrayIndex IsNot Nothing Then
                'Remove -3 id (RSid=-2, no Id= -1; -3 is connected to wall)
                For i = ArrayIndex.GetUpperBound(0) To 0 Step -1
                    If ArrayIndex(i) < -1 Then
                        GeometryHelpers.Array_RemoveItem(ArrayIndex, i)
                    End If
                Next
                Return True
            End If

        End Function
        ''' <summary>
        ''' Get a list of waler section index from List of waler section using Timber in this project
        ''' </summary>
        ''' <param name="WalerSections"></param>
        Public Function GenerateListOfWaleSectionsTimber(ByRef WalerSections As List(Of Waler), ByRef ArrayIndex() As Integer) As Boolean
            ' Follows the same steps again for walers whose WalerSectionType equals the value read
            ' from BinaryResources. The True/False result works as in
            ' GenerateListOfHYDWaleSections.
            If WalerSections Is Nothing OrElse WalerSections.Count = 0 Then
                Return False
            End If

            Dim Count As Integer = -1
            If ArrayIndex IsNot Nothing Then Count = ArrayIndex.GetUpperBound(0)


            For i = 0 To WalerSections.Count - 1
                '(Strut), if waler alone or combined waler with strut, temp draw strut elevation with section connected to wall
                If WalerSections(i).WalerSectionType = BinaryResources.GetInt(3) Then

                    'Add new terms
                    Count += 1
                    ReDim Preserve ArrayIndex(Count)

                    ArrayIndex(Count) = WalerSections(i).WL_Index
                End If
            Next

            'remove duplicated id
            GeometryHelpers.Array_removeDuplicates(ArrayIndex)
            If ArrayIndex IsNot Nothing Then
                'Remove -3 id (RSid=-2, no Id= -1; -3 is connected to wall)
                For i = ArrayIndex.GetUpperBound(0) To 0 Step -1
                    If ArrayIndex(i) < -1 Then
                        GeometryHelpers.Array_RemoveItem(ArrayIndex, i)
                    End If
                Next
                Return True
            End If

        End Function


    End Class
End Module
