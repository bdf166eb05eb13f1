' Copies preset choices and preset factor tables into design objects, with every numeric value
' looked up through BinaryResources rather than written inline. GeneralCodeMode takes its own
' flags (IsFlagAO, IsFlagU, IsFlagV, IsFlagAM) and ModeIndexAn and pushes them onto a design
' section, either on the section itself or on each of its stages through a section-level loop that
' calls a stage-level overload. PileResistanceFactors is a named set of ModelCombination rows
' carrying base, side, tip and side-total factors. Its SetDefault methods rebuild a caller's list
' of such sets into fixed presets, indexing sets and rows by looked-up positions. Clone makes a
' copy with its own row list, and WriteToXML writes the set as an XML element.
Partial Module SoilCodeDefaults

    Partial Public Class GeneralCodeMode

        ''' <summary>
        ''' The groundwater setting depends only on IsFlagAO: one of two integer lookups is chosen
        ''' and CBool turns a nonzero result into True and zero into False. ByRef lets the
        ''' assignment reach the caller's variable even if DesignSection is a value type.
        ''' </summary>
        Public Sub PassTBstiffnessMethod(ByRef section As SummaryTableBuilder.DesignSection)
            If (IsFlagAO = True) Then
                section.HasGroundwater = CBool(BinaryResources.GetInt(0))
            Else
                section.HasGroundwater = CBool(BinaryResources.GetInt(1))
            End If
        End Sub

        ''' <summary>
        ''' Visits stage indices from GetInt(1) up to GetNumberOfStages() inclusive, stepping by
        ''' GetInt(0), and hands each stage to the stage overload. No flag is checked here; the
        ''' overload decides per stage whether anything changes, so the loop always runs.
        ''' </summary>
        Public Sub PassPreferredWaterMethod(ByRef section As SummaryTableBuilder.DesignSection)
            For i As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                ' Overload resolution picks the StageSettings version because the argument is a
                ' stage, not a section; this is not a recursive call on the section.
                PassPreferredWaterMethod(section.Stages(i))
            Next
        End Sub
        ''' <summary>
        ''' When IsFlagU is False the stage's UseNetWaterForceMethod is left exactly as it was; only
        ''' when IsFlagU is True is it overwritten with IsFlagV. So IsFlagU gates the change and
        ''' IsFlagV supplies the value.
        ''' </summary>
        Public Sub PassPreferredWaterMethod(ByRef stage As StageListHelpers.StageSettings)
            If IsFlagU = False Then Exit Sub
            stage.UseNetWaterForceMethod = IsFlagV
        End Sub

        ''' <summary>
        ''' IsFlagAM is tested before the loop so the whole stage walk is skipped when it is False.
        ''' The stage overload tests the same flag again, which keeps it correct when it is called
        ''' on a single stage directly.
        ''' </summary>
        Public Sub PassUndrainedState(ByRef section As SummaryTableBuilder.DesignSection)
            If IsFlagAM = False Then Exit Sub
            ' Same index range as the water-method loop: GetInt(1) through GetNumberOfStages()
            ' inclusive, step GetInt(0).
            For i As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                PassUndrainedState(section.Stages(i))
            Next
        End Sub
        ''' <summary>
        ''' Writes ModeIndexAn into the stage's UndrainedAnalysis only when IsFlagAM is True;
        ''' otherwise the stage keeps its current value.
        ''' </summary>
        Public Sub PassUndrainedState(ByRef stage As StageListHelpers.StageSettings)
            If IsFlagAM = False Then Exit Sub
            stage.UndrainedAnalysis = ModeIndexAn
        End Sub

    End Class

    Partial Public Class PileResistanceFactors

        ''' <summary>
        ''' Display name of the set; the presets overwrite it and WriteToXML writes it as the Name
        ''' element.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Factor rows of the set. The presets address rows by position, so the order of this list
        ''' is what ties each stored value to its row.
        ''' </summary>
        Public Layers As List(Of ModelCombination)
        ''' <summary>
        ''' Copied by Clone and written to XML under the element name AskSure; nothing here reads it
        ''' otherwise.
        ''' </summary>
        Public IsActive5 As Boolean
        ''' <summary>
        ''' Written to XML as PileType. The presets set it from GetInt(1), from GetInt(0), or to -1.
        ''' </summary>
        Public PileType As Integer

        ''' <summary>
        ''' Builds a set whose rows are numbered from GetInt(1) to count inclusive, so the row count
        ''' depends on both the argument and that lookup. Name starts empty and PileType starts at
        ''' GetInt(1).
        ''' </summary>
        Public Sub New(count As Integer)
            Me.Layers = New List(Of ModelCombination)
            Me.Layers.Clear()
            Name = ""
            ' Each pass appends one default ModelCombination and sets its Label to the loop index
            ' plus GetInt(0), turned into text by the string concatenation.
            For i As Integer = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                Me.Layers.Add(New ModelCombination With {
                    .Label = "" & (i + BinaryResources.GetInt(0))
                })
            Next
            PileType = BinaryResources.GetInt(1)
        End Sub
        ''' <summary>
        ''' Leaves Name as Nothing, IsActive5 False and PileType 0, the language defaults, with an
        ''' empty Layers list. Clone depends on this empty list so it can append copies without
        ''' leftover rows.
        ''' </summary>
        Public Sub New()
            Layers = New List(Of ModelCombination)
        End Sub

        ''' <summary>
        ''' Copies the three scalar fields, then appends the result of each row's own Clone in the
        ''' original order, so the copy has its own list object and adding or removing rows on one
        ''' set does not touch the other.
        ''' </summary>
        Public Function Clone() As PileResistanceFactors
            Dim copy As New PileResistanceFactors
            With copy
                .Name = Name
                .IsActive5 = IsActive5
                .PileType = PileType
                For Each layer As ModelCombination In Me.Layers
                    .Layers.Add(layer.Clone)
                Next
            End With
            Return copy
        End Function

        ''' <summary>
        ''' Works only on the list passed in, not on Me. In order it resizes the list, discards
        ''' every set's rows and adds fresh ones, then writes the named presets. Each later index
        ''' into factors and Layers relies on the resizing and row rebuild having run first.
        ''' </summary>
        Public Sub SetDefaultEC7(ByRef factors As List(Of PileResistanceFactors))

            ' Growth loop: the index runs from the current Count up to GetInt(2) inclusive,
            ' appending one new set per pass and naming it from its index plus GetInt(0). The rows
            ' these sets get from their constructor are thrown away at the rebuild below.
            If factors.Count < BinaryResources.GetInt(2) Then
                For i As Integer = factors.Count To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
                    Dim factorSet = New PileResistanceFactors(BinaryResources.GetInt(2))
                    factorSet.Name = "" & (i + BinaryResources.GetInt(0))
                    factors.Add(factorSet)
                Next
            End If
            ' Shrink loop: removes entries from the last index down to GetInt(3). Going backwards
            ' means each RemoveAt takes the current last item, so the positions of the entries
            ' that remain never shift mid-loop.
            If factors.Count > BinaryResources.GetInt(2) Then
                For i As Integer = (factors.Count - BinaryResources.GetInt(0)) To BinaryResources.GetInt(3) Step -1
                    factors.RemoveAt(i)
                Next
            End If

            ' Every set, whether kept or newly added, loses all its rows, including labels, and
            ' gets default ModelCombination rows numbered GetInt(1) to GetInt(2). Labels are then
            ' set again only on the rows the preset blocks below touch.
            For Each item As PileResistanceFactors In factors
                item.Layers.Clear()
                For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
                    item.Layers.Add(New ModelCombination)
                Next
            Next

            ' Each preset block follows one pattern: pick a set position, set Name and PileType,
            ' then fill rows starting at position GetInt(1) and advancing by GetInt(0). Each row
            ' gets a Label of its position plus GetInt(0) and four factors read from GetDouble
            ' with a literal or named key.
            Dim setIndex As Integer = BinaryResources.GetInt(1)
            Dim rowIndex As Integer
            factors(setIndex).Name = "Compression"
            factors(setIndex).PileType = BinaryResources.GetInt(1)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            ' In this row base, side and tip share one lookup key and only SideTotalFactor uses a
            ' different key (CodeFifty). The rows after it follow the same split with other keys.
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(CodeFifty)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(502)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(102)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(4)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(4)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(4)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(230)
            ' The Tension set reuses the same row sequence. Its first row is the only one in this
            ' method where base, side and tip all use different keys.
            setIndex = BinaryResources.GetInt(0)
            factors(setIndex).Name = "Tension"
            ' PileType for this set comes from GetInt(0), while the other two presets in this
            ' method use GetInt(1).
            factors(setIndex).PileType = BinaryResources.GetInt(0)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(CodeFifty)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(502)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(CodeFifty)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(502)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(102)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(230)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(4)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(83)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(230)
            ' The Weight and Total Bearing Force set shares its second and third rows' keys with
            ' the Compression set. Its first and last rows mix keys across the factor columns.
            setIndex = BinaryResources.GetInt(3)
            factors(setIndex).Name = "Weight and Total Bearing Force"
            factors(setIndex).PileType = BinaryResources.GetInt(1)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(CodeFifty)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(102)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(502)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(102)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            ' Key 1596 appears only here among the presets shown; tip uses CodeFiftyTwo and
            ' side-total uses 230.
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(1596)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(4)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(CodeFiftyTwo)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(230)
        End Sub
        ''' <summary>
        ''' Clear empties the caller's existing list object, so any other reference to that list
        ''' sees the change too. The list is then refilled with sets numbered GetInt(1) to
        ''' GetInt(3), each built with GetInt(2)-based rows.
        ''' </summary>
        Public Sub SetDefaultUnityValues(ByRef factors As List(Of PileResistanceFactors))
            factors.Clear()
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                factors.Add(New PileResistanceFactors(BinaryResources.GetInt(2)))
            Next

            ' All three user-defined sets get the same shape: every factor of every filled row
            ' reads GetDouble(9). Only Name and PileType tell the sets apart. The labels written
            ' here use the same index-plus-GetInt(0) formula as the constructor, so they match
            ' what it already set.
            Dim setIndex As Integer = BinaryResources.GetInt(1)
            factors(setIndex).Name = "User Defined 1"
            factors(setIndex).PileType = BinaryResources.GetInt(1)
            Dim rowIndex As Integer = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            ' PileType here comes from GetInt(0); the first and third user sets use GetInt(1),
            ' matching the EC7 preset pattern.
            setIndex = BinaryResources.GetInt(0)
            factors(setIndex).Name = "User Defined 2"
            factors(setIndex).PileType = BinaryResources.GetInt(0)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            setIndex = BinaryResources.GetInt(3)
            factors(setIndex).Name = "User Defined 3"
            factors(setIndex).PileType = BinaryResources.GetInt(1)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "" & (rowIndex + BinaryResources.GetInt(0))
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(9)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(9)
        End Sub
        ''' <summary>
        ''' Unlike the other presets, this assigns a brand-new list to the ByRef parameter, so the
        ''' caller's variable ends up pointing at the new list. Any other holder of the old list
        ''' keeps its old contents. Each set is built with GetInt(3)-based rows.
        ''' </summary>
        Public Sub SetDefaultServiceUSA(ByRef factors As List(Of PileResistanceFactors))
            factors = New List(Of PileResistanceFactors)
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                factors.Add(New PileResistanceFactors(BinaryResources.GetInt(3)))
            Next

            Dim setIndex As Integer = BinaryResources.GetInt(1)
            factors(setIndex).Name = "Tension Only - all compaction levels, vibrofloatation"
            ' PileType -1 is written literally instead of being looked up; the second set in this
            ' method uses GetInt(1).
            factors(setIndex).PileType = -1
            Dim rowIndex As Integer = BinaryResources.GetInt(1)
            ' The fixed text labels replace the numeric labels the constructor gave these rows.
            ' All four factors in each row of this set share one key.
            factors(setIndex).Layers(rowIndex).Label = "N < 10"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(LoadSlot43)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(LoadSlot43)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(LoadSlot43)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(LoadSlot43)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N < 15"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(138)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(138)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(138)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(138)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N > 50"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(475)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(475)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(475)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(475)

            setIndex = BinaryResources.GetInt(0)
            factors(setIndex).Name = "Timber, tension - dump in water - low or no compaction"
            factors(setIndex).PileType = BinaryResources.GetInt(1)
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "N < 10"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(101)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(101)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(101)
            ' In this set base, side and tip share a key different from the first set's, but
            ' SideTotalFactor reuses the first set's key for the same row (LoadSlot43, then 138
            ' and 475 below).
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(LoadSlot43)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N < 15"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(1014)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(1014)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(1014)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(138)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N > 50"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(CodeFiftyTwo)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(CodeFiftyTwo)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(CodeFiftyTwo)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(475)

            setIndex = BinaryResources.GetInt(3)
            ' In the third set all four factors share one key per row: BearingFactorCode, then 83,
            ' then 502.
            factors(setIndex).Name = "Friction/End Bearing - Medium Soil Plug - Pile Tip closest to cone tip"
            factors(setIndex).PileType = -1
            rowIndex = BinaryResources.GetInt(1)
            factors(setIndex).Layers(rowIndex).Label = "N < 10"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(BearingFactorCode)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(BearingFactorCode)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(BearingFactorCode)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(BearingFactorCode)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N < 15"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(83)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(83)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(83)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(83)
            rowIndex += BinaryResources.GetInt(0)
            factors(setIndex).Layers(rowIndex).Label = "N > 50"
            factors(setIndex).Layers(rowIndex).BaseFactor = BinaryResources.GetDouble(502)
            factors(setIndex).Layers(rowIndex).SideFactor = BinaryResources.GetDouble(502)
            factors(setIndex).Layers(rowIndex).TipFactor = BinaryResources.GetDouble(502)
            factors(setIndex).Layers(rowIndex).SideTotalFactor = BinaryResources.GetDouble(502)
        End Sub

        ''' <summary>
        ''' Opens a PileResistanceFactors element whose ID attribute defaults to "ALL". Because ID
        ''' is an Optional ByRef parameter, a caller can pass a variable or leave it out.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, Optional ByRef ID As String = "ALL")
            x.WriteStartElement("PileResistanceFactors")
            x.WriteAttributeString("ID", ID)

            ' lastIndex is Layers.Count minus GetInt(0). It serves both as the
            ' NumOfBoringLocations value and as the inclusive upper bound of the child loop below.
            Dim lastIndex As Integer = (Layers.Count - BinaryResources.GetInt(0))

            x.WriteElementString("Name", Name)
            ' The non-string arguments here are turned into text by implicit conversion, so the
            ' Boolean IsActive5 is written as True or False and the integers as digits.
            x.WriteElementString("NumOfBoringLocations", lastIndex)
            x.WriteElementString("AskSure", IsActive5)
            x.WriteElementString("PileType", PileType)

            ' Skips the child loop entirely when lastIndex is below the loop's start GetInt(1), as
            ' with an empty Layers list. No PileResistanceFactor elements are written in that
            ' case.
            If lastIndex >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    x.WriteStartElement("PileResistanceFactor")
                    ' Each child element's ID is the loop index. Its contents come from NameR(i),
                    ' GammaB(i), GammaS(i), GammaT(i) and GammaST(i) called with that index, not
                    ' from reading Layers directly.
                    x.WriteAttributeString("ID", i)
                    x.WriteElementString("Name", NameR(i))
                    x.WriteElementString("GammaB", GammaB(i))
                    x.WriteElementString("GammaS", GammaS(i))
                    x.WriteElementString("GammaT", GammaT(i))
                    x.WriteElementString("GammaST", GammaST(i))
                    x.WriteEndElement()
                Next
            End If
            ' Closes the outer PileResistanceFactors element. Each child element is closed inside
            ' the loop, so start and end calls stay balanced whether or not the loop ran.
            x.WriteEndElement()
        End Sub

    End Class

End Module
