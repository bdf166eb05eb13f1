''' <summary>
''' Builds and converts lists of bar entries, each holding a bar section together with an area, a
''' cost and an integer kind code, with all values read from BinaryResources and TextDecoder. Both
''' SetDefault overloads empty their target list, refill it through SetDefaultUSunits, and convert
''' every entry only when the requested unit code is above the resource integer at index 0. One
''' overload works on a project's RebarUnitEntries and the other on the shared UnitEntries list.
''' ModifyUnits hands the embedded bar to SlabDesign for conversion and scales Cost and Area itself,
''' so an entry must be converted exactly once.
''' </summary>
Module RebarUnits
    ''' <summary>
    ''' Module-wide list shared by every caller; SetDefault(UnitCoeff) clears and refills this same
    ''' object, so any reference held elsewhere sees the new entries.
    ''' </summary>
    Public UnitEntries As List(Of UnitEntry) = New List(Of UnitEntry)
    Public Class UnitEntry
        Public Section As SlabDesign.Rebar
        Public Area As Double
        Public Cost As Double
        ''' <summary>
        ''' Kind code; the defaults fill it from resource integers 1, 0 and 3 rather than from the
        ''' KindMetric, KindImperial and KindCustom constants below.
        ''' </summary>
        Public Type As Integer

        Public Const KindMetric As Integer = 0
        Public Const KindImperial As Integer = 1
        Public Const KindCustom As Integer = 2
        ''' <summary>
        ''' The project's list is emptied first, so repeated calls leave exactly the seven defaults
        ''' instead of stacking further copies.
        ''' </summary>
        Public Overloads Shared Sub SetDefault(ByRef UnitCoeff As Integer, ByRef DP As ProjectModel)
            DP.RebarUnitEntries.Clear()

            SetDefaultUSunits(DP.RebarUnitEntries)

            ' Conversion runs only for unit codes above the base code read from resources; at or
            ' below it, entries keep their resource values. The rounding flag is also a resource
            ' integer, tested against zero.
            If UnitCoeff > BinaryResources.GetInt(0) Then
                Dim uu As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(
                    BinaryResources.GetInt(0), UnitCoeff)
                For Each entry As UnitEntry In DP.RebarUnitEntries
                    entry.ModifyUnits(uu, BinaryResources.GetInt(1) <> 0)
                Next
            End If
        End Sub
        ' The default prestress bars of the module's own list (UnitEntries), which the section
        ' analysis reads by PrestressBarIndex, in the units of unit system UnitCoeff.
        Public Overloads Shared Sub SetDefault(ByRef UnitCoeff As Integer)
            ' Clearing first keeps the shared list at seven entries after each call.
            UnitEntries.Clear()
            SetDefaultUSunits(UnitEntries)
            If UnitCoeff > BinaryResources.GetInt(0) Then
                Dim uu As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(
                    BinaryResources.GetInt(0), UnitCoeff)
                For Each entry As UnitEntry In UnitEntries
                    entry.ModifyUnits(uu, BinaryResources.GetInt(1) <> 0)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Appends seven entries in a fixed order and never clears, so calling it on a list that
        ''' already has entries adds seven more. Some entries share resource values: the first three
        ''' use cost index 904 and the last two cost index 918.
        ''' </summary>
        Public Overloads Shared Sub SetDefaultUSunits(ByRef at As List(Of UnitEntry))
            Dim a26 As UnitEntry = New UnitEntry()
            a26.Section.Name = TextDecoder.Decode("", 61422)
            a26.Section.Diameter = BinaryResources.GetDouble(287)
            a26.Section.SteelArea = BinaryResources.GetDouble(902)
            a26.Area = BinaryResources.GetDouble(903)
            a26.Cost = BinaryResources.GetDouble(904)
            a26.Type = BinaryResources.GetInt(1)
            at.Add(a26)
            Dim a26_7 As UnitEntry = New UnitEntry()
            a26_7.Section.Name = TextDecoder.Decode("", 60659)
            a26_7.Section.Diameter = BinaryResources.GetDouble(111)
            a26_7.Section.SteelArea = BinaryResources.GetDouble(905)
            a26_7.Area = BinaryResources.GetDouble(906)
            a26_7.Cost = BinaryResources.GetDouble(904)
            a26_7.Type = BinaryResources.GetInt(1)
            at.Add(a26_7)
            Dim a26_6 As UnitEntry = New UnitEntry()
            a26_6.Section.Name = TextDecoder.Decode("", 60942)
            a26_6.Section.Diameter = BinaryResources.GetDouble(156)
            a26_6.Section.SteelArea = BinaryResources.GetDouble(907)
            a26_6.Area = BinaryResources.GetDouble(908)
            a26_6.Cost = BinaryResources.GetDouble(904)
            a26_6.Type = BinaryResources.GetInt(1)
            at.Add(a26_6)
            Dim a15 As UnitEntry = New UnitEntry()
            a15.Section.Name = TextDecoder.Decode("", 63344)
            a15.Section.Diameter = BinaryResources.GetDouble(909)
            a15.Section.SteelArea = BinaryResources.GetDouble(910)
            a15.Area = BinaryResources.GetDouble(911)
            a15.Cost = BinaryResources.GetDouble(912)
            a15.Type = BinaryResources.GetInt(0)
            at.Add(a15)
            Dim A22 As UnitEntry = New UnitEntry()
            A22.Section.Name = TextDecoder.Decode("", 58343)
            A22.Section.Diameter = BinaryResources.GetDouble(913)
            A22.Section.SteelArea = BinaryResources.GetDouble(914)
            A22.Area = BinaryResources.GetDouble(915)
            A22.Cost = BinaryResources.GetDouble(912)
            A22.Type = BinaryResources.GetInt(0)
            at.Add(A22)
            Dim entry6 As UnitEntry = New UnitEntry()
            entry6.Section.Name = TextDecoder.Decode("", 57523)
            entry6.Section.Diameter = BinaryResources.GetDouble(17)
            entry6.Section.SteelArea = BinaryResources.GetDouble(916)
            entry6.Area = BinaryResources.GetDouble(917)
            entry6.Cost = BinaryResources.GetDouble(918)
            entry6.Type = BinaryResources.GetInt(3)
            at.Add(entry6)
            Dim entry7 As UnitEntry = New UnitEntry()
            entry7.Section.Name = TextDecoder.Decode("", 62665)
            entry7.Section.Diameter = BinaryResources.GetDouble(111)
            entry7.Section.SteelArea = BinaryResources.GetDouble(919)
            entry7.Area = BinaryResources.GetDouble(920)
            entry7.Cost = BinaryResources.GetDouble(918)
            entry7.Type = BinaryResources.GetInt(3)
            at.Add(entry7)
        End Sub
        ''' <summary>
        ''' Converts one entry in place. Calling it twice applies every factor twice, so callers
        ''' convert freshly built defaults only.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            SlabDesign.ModifyUnits_Rebar(Section, U, DoRound)
            Me.Cost *= U.E
            Me.Area *= U.PoissonRatio
            ' Rounding comes after scaling: with a factor of 2 and rF of 1, an Area of 1.234
            ' becomes 2.468 and then 2.5.
            If DoRound = True Then
                Me.Cost = Math.Round(Me.Cost, U.n)
                Me.Area = Math.Round(Me.Area, U.rF)
            End If
        End Sub
    End Class

End Module
