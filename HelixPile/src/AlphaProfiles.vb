' Picks an alpha factor for a soft-rock type and a strength value fc from a table of bands. Each
' Band2 holds a set of types, an fc range in its own unit system and an alpha, and IsApplicable
' converts fc into that system before testing the range. SetCNprofile must fill a Profile before
' ReturnAlpha scans its bands and keeps the smallest alpha among those that apply.
' ReturnAlphaTieback feeds a Tieback wall into the same lookup.
Option Explicit On
Module AlphaProfiles

    Class Band2
        ''' <summary>
        ''' IsApplicable reads this list. A list short enough to pass its count test applies the
        ''' band to any type.
        ''' </summary>
        Public ApplicableTypes As List(Of Integer)
        Public Const TypeZero As Integer = 0
        Public Const TypeOne As Integer = 1
        Public Const TypeTwo As Integer = 2
        Public Const TypeThree As Integer = 3
        Public LowerLimit As Double
        Public UpperLimit As Double
        Public UnitSystem As Integer
        Public Alpha As Double

        Public Sub New()
            ApplicableTypes = New List(Of Integer)
        End Sub

        Public Function IsApplicable(ByRef fc As Double, ByRef SoftRockType As Integer, ByRef Units As ProjectInfoHelper.ProjectInfo2) As Boolean

            ' The list's contents are checked only when it holds more entries than the resource
            ' threshold.
            If Me.ApplicableTypes.Count() <= BinaryResources.GetInt(1) OrElse Me.ApplicableTypes.Contains(SoftRockType) Then
                ' NOTE: Units is the unit system of fc
                Dim fcc As Double = fc
                ' fcc is scaled by the ratio of the d values in the two MaterialTable rows. Both
                ' rows are indexed by unit system minus the same resource offset. For example, d =
                ' 2 for the project and d = 4 for the band turns fc = 10 into 5.
                If (Units.UnitSystem <> Me.UnitSystem) Then fcc *= UnitConversions.MaterialTable(Units.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).d
                ' The upper bound is exclusive, so an fcc equal to UpperLimit fails this band.
                If (If(Not (Me.LowerLimit <= fcc), 1, 0) = BinaryResources.GetInt(1)) And fcc < Me.UpperLimit Then
                    Return BinaryResources.GetInt(0) <> 0
                End If
            End If
            Return False
        End Function

    End Class

    Class Profile
        Public Name As String
        Public Bands As List(Of Band2)
        Public DefaultAlpha As Double

        Public Sub New()
            Bands = New List(Of Band2)
        End Sub

        ''' <summary>
        ''' Appends nine bands, all in one unit system. Calling it twice adds duplicate bands, which
        ''' leave ReturnAlpha unchanged because it takes a minimum.
        ''' </summary>
        Public Sub SetCNprofile()
            Name = TextDecoder.Decode("", 58886)
            DefaultAlpha = BinaryResources.GetDouble(111)

            Dim band As Band2
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(1))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(923)
            band.UpperLimit = BinaryResources.GetDouble(653)
            band.Alpha = BinaryResources.GetDouble(924)
            Bands.Add(band)
            ' Bands two to four share one type and chain their limits, so each upper limit is the
            ' next band's lower limit. The fourth band ends where the first begins.
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(1))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(675)
            band.UpperLimit = BinaryResources.GetDouble(925)
            band.Alpha = BinaryResources.GetDouble(926)
            Bands.Add(band)
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(1))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(925)
            band.UpperLimit = BinaryResources.GetDouble(927)
            band.Alpha = BinaryResources.GetDouble(383)
            Bands.Add(band)
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(1))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(927)
            band.UpperLimit = BinaryResources.GetDouble(923)
            band.Alpha = BinaryResources.GetDouble(926)
            Bands.Add(band)
            ' The next four bands cover two types, with their limits chained the same way.
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(0))
            band.ApplicableTypes.Add(BinaryResources.GetInt(3))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(8)
            band.UpperLimit = BinaryResources.GetDouble(928)
            band.Alpha = BinaryResources.GetDouble(926)
            Bands.Add(band)
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(0))
            band.ApplicableTypes.Add(BinaryResources.GetInt(3))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(928)
            band.UpperLimit = BinaryResources.GetDouble(929)
            band.Alpha = BinaryResources.GetDouble(199)
            Bands.Add(band)
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(0))
            band.ApplicableTypes.Add(BinaryResources.GetInt(3))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(929)
            band.UpperLimit = BinaryResources.GetDouble(930)
            band.Alpha = BinaryResources.GetDouble(924)
            Bands.Add(band)
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(0))
            band.ApplicableTypes.Add(BinaryResources.GetInt(3))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(930)
            band.UpperLimit = BinaryResources.GetDouble(931)
            band.Alpha = BinaryResources.GetDouble(57)
            Bands.Add(band)
            ' The last band covers two further types in one range, starting from the same lower
            ' resource as the group above.
            band = New Band2()
            band.ApplicableTypes.Add(BinaryResources.GetInt(2))
            band.ApplicableTypes.Add(BinaryResources.GetInt(15))
            band.UnitSystem = BinaryResources.GetInt(3)
            band.LowerLimit = BinaryResources.GetDouble(8)
            band.UpperLimit = BinaryResources.GetDouble(932)
            band.Alpha = BinaryResources.GetDouble(111)
            Bands.Add(band)
        End Sub

        Public Function ReturnAlpha(ByRef SoftRockType As Integer, ByRef fc As Double, ByRef Units As ProjectInfoHelper.ProjectInfo2) As Double
            ' This start value is a sentinel: a band's alpha replaces it only when smaller, and an
            ' unchanged value after the scan selects DefaultAlpha.
            Dim alpha As Double = BinaryResources.GetDouble(86)

            ' Every visited band that applies feeds a running minimum, so band order does not
            ' change the result.
            For i As Integer = BinaryResources.GetInt(1) To Bands.Count() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If (Bands(i).IsApplicable(fc, SoftRockType, Units)) Then
                    alpha = Math.Min(alpha, Bands(i).Alpha)
                End If
            Next
            ' This also falls back when a matching band's alpha equals the sentinel exactly.
            If (alpha = BinaryResources.GetDouble(86)) Then
                alpha = DefaultAlpha
            End If

            Return alpha
        End Function

        Public Function ReturnAlphaTieback(ByRef InitialWall As Calculations.Tieback, ByRef Units As ProjectInfoHelper.ProjectInfo2) As Double

            ' ReturnAlpha takes this local copy ByRef instead of the wall's own Type.
            Dim type = InitialWall.Type

            ' A wall of this resource type whose Dinternal exceeds the resource limit is looked up
            ' as another type, with YieldStrength used as fc.
            If InitialWall.Type = BinaryResources.GetInt(1) And InitialWall.Dinternal > BinaryResources.GetDouble(8) Then
                type = BinaryResources.GetInt(0)
            End If
            Return ReturnAlpha(type, InitialWall.YieldStrength, Units)

        End Function
    End Class

End Module
