' Holds one bar segment's rebar, lengths, flags and point list, with starting values drawn from
' BinaryResources, and converts its length fields in place to another unit system.
Partial Friend Module SlabReinforcement

    Partial Public Class BarSegment
        Public Rebar As New SlabDesign.Rebar(BinaryResources.GetInt(1))

        Public Length1 As Double = BinaryResources.GetDouble(8)
        Public Length2 As Double = BinaryResources.GetDouble(8)
        Public Depth As Double = BinaryResources.GetDouble(8)
        Public Tail As Double = BinaryResources.GetDouble(8)
        Public Cover As Double = BinaryResources.GetDouble(8)
        Public Span As Double = BinaryResources.GetDouble(8)

        Public Kind As Integer = BinaryResources.GetInt(1)


        ''' <summary>
        ''' Starts as a one-element array holding a default SlabPoint, so it is never empty or
        ''' Nothing before it is assigned.
        ''' </summary>
        Public Points() As SlabPoint = {New SlabPoint()}
        ''' <summary>
        ''' These Boolean fields take an integer result, so any nonzero value gives True.
        ''' </summary>
        Public HasStartHook As Boolean = BinaryResources.GetInt(1)
        Public HasHooks As Boolean = BinaryResources.GetInt(1)
        Public Reserve As Double = BinaryResources.GetDouble(8)
        Public Area As Double = BinaryResources.GetDouble(8)

        Public IsBent As Boolean = BinaryResources.GetInt(1)
        Public IsSecondary As Boolean = BinaryResources.GetInt(0)
        Public Grade As Integer = BinaryResources.GetInt(1)
        Public IsBent2 As Boolean = BinaryResources.GetInt(0)


        ''' <summary>
        ''' Converts the nested Rebar first, with the same conversion and rounding flag, then scales
        ''' each length field by U.L.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            SlabDesign.ModifyUnits_Rebar(Rebar, U, DoRound)


            Length1 *= U.L
            Length2 *= U.L
            Depth *= U.L
            Tail *= U.L
            Cover *= U.L
            Span *= U.L
            ' Rounds to U.h decimals, e.g. Length1 2 with U.L 0.3048 and U.h 2 becomes 0.6096,
            ' then 0.61.
            If DoRound Then
                Length1 = Math.Round(Length1, U.h)
                Length2 = Math.Round(Length2, U.h)
                Depth = Math.Round(Depth, U.h)
                Tail = Math.Round(Tail, U.h)
                Cover = Math.Round(Cover, U.h)
            End If
        End Sub
    End Class
End Module
