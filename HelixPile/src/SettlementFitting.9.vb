Imports System.Math

Partial Friend Module SettlementFitting
    Partial Public Class SettlementFitness

#Region "3D Helper Functions"

        ''' <summary>
        ''' Finds the start of the "ultimate plateau" in the control plane integration.
        ''' The method walks backward from the final integration point and checks whether
        ''' the unit skin friction (Pi) at each earlier point is within `plateau_threshold` of the final point's Pi.
        ''' This helps identify fully mobilized skin friction (Ultimate Capacity region) for clay layers.
        ''' </summary>
        ''' <param name="Points">The integration points from the core interaction analysis (Pi and Yi values).</param>
        ''' <param name="plateau_threshold">
        ''' The tolerance threshold for detecting the plateau. e.g. 0.05 means a 5% relative deviation allowed.
        ''' </param>
        ''' <returns>
        ''' The plateau result: start index, start depth, layer bottom depth, Pi at the bottom and the zone count.
        ''' </returns>
        Public Shared Function FindUltimatePlateauStart(ByVal Points As MOD_HelicalPileResults.PYresponse,
                                           Optional ByVal plateau_threshold As Double = 0.03) As PlateauResult

            Dim result As New PlateauResult With {
                .LayerId = -1,
                .Depth = BinaryResources.GetDouble(8),
                .Thickness = BinaryResources.GetDouble(8),
                .Resistance = BinaryResources.GetDouble(8),
                .Modulus = BinaryResources.GetDouble(8),
                .IsActive = CBool(BinaryResources.GetInt(1)),
                .Rank = BinaryResources.GetInt(1)
            }

            If Points.P Is Nothing OrElse Points.y Is Nothing Then
                Console.WriteLine($"    [ClayPlateau] Error: integration points Pi or Yi array is empty.")
                Return result
            End If

            Dim endI As Integer = Points.P.Length - BinaryResources.GetInt(0)

            If endI < BinaryResources.GetInt(2) Then
                Console.WriteLine($"    [ClayPlateau] Error: integration point numbers are too small (< {endI + BinaryResources.GetInt(0)}), cannot calculate baseline value.")
                Return result
            End If
            Dim baseSfp As Double = Points.P(endI)

            If baseSfp <= BinaryResources.GetDouble(8) Then
                Console.WriteLine($"    [ClayPlateau] Detail: SFP is 0")
                Return result
            End If

            Dim plateauStart As Integer = endI
            Dim criticalCount As Integer = BinaryResources.GetInt(0)

            Console.WriteLine()
            Console.WriteLine($"    [ClayPlateau]: Determine Plateau Zone")
            Console.WriteLine($"    [ClayPlateau]  LayerBottom Start Index: {endI + BinaryResources.GetInt(0)}")
            Console.WriteLine($"    [ClayPlateau]  LayerBottom Pi: {baseSfp:F4}")
            Console.WriteLine($"    [ClayPlateau]  Threshold: {plateau_threshold * BinaryResources.GetDouble(88):F1}%")
            Console.WriteLine()
            Console.WriteLine($"    [ClayPlateau]  The sum of the Pi values of the source points from the Start Index to the tip:")

            For endj As Integer = endI - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                Dim currentSfp As Double = Points.P(endj)
                Dim deviationRatio As Double = Abs(currentSfp - baseSfp) / baseSfp

                Console.WriteLine($"      Index {endj:D3}: Pi = {currentSfp:F4}, Yi(Depth) = {Points.y(endj):F4}, Deviation = {deviationRatio * BinaryResources.GetDouble(88):F1}%")

                If deviationRatio <= plateau_threshold Then
                    plateauStart = endj
                    criticalCount = criticalCount + BinaryResources.GetInt(0)
                    Console.WriteLine($"        -> Within threshold, continue extending threshold")
                Else
                    Console.WriteLine($"        -> Exceed threshold {plateau_threshold * BinaryResources.GetDouble(88):F1}%, Terminate the expansion of the threshold")
                    Exit For
                End If
            Next

            result.LayerId = plateauStart
            result.Depth = Points.y(plateauStart)
            result.Thickness = Points.y(endI)
            result.Resistance = baseSfp
            result.Modulus = result.Thickness - result.Depth
            result.Rank = criticalCount
            result.IsActive = If(criticalCount < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1)

            Console.WriteLine()
            Console.WriteLine($"    [ClayNxPlateau]: Final Results")
            Console.WriteLine($"    [ClayNxPlateau]  Boundary: Index {plateauStart} ~ {endI}")
            Console.WriteLine($"    [ClayNxPlateau]  Nx Layer Bottom Point: {result.Depth}")
            Console.WriteLine($"    [ClayNxPlateau]  Nx Layer Tip Point: {result.Thickness}")
            Console.WriteLine($"    [ClayNxPlateau]  Nx Layer Thickness: {result.Modulus}")
            Console.WriteLine($"    [ClayNxPlateau]  Critical Zone Count: {criticalCount}")
            Console.WriteLine($"    [ClayNxPlateau]  Layer Bottom Pi: {result.Resistance}")
            Console.WriteLine($"    [ClayNxPlateau]  Could critical zone cuurent layer? {If(result.IsActive, "Yes", "No")}")

            Return result
        End Function

#End Region

    End Class
End Module
