' Holds one support stage's settings, rescales its force values and temperature between unit
' systems in place, and copies them into a new instance via Clone.
Partial Friend Module SoilReinforcement
    Public Class SupportStage

        Public MyN As Integer
        Public IsActive As Boolean
        Public IsPrestressed As Boolean
        Public Prestress As Double
        Public ThermalE As Double
        Public Temperature As Double
        Public TreatSlabAsPlug As Boolean
        Public PaccidentY As Double
        Public PaccidentH As Double
        Public WeightLoad As Double

        ''' <summary>
        ''' Changes this instance in place, so calling it twice applies the factor twice; the ByRef
        ''' flags are only read, never assigned.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean, ByRef ConvertTemp As Boolean, ByRef ConvertToC As Boolean)

            ' All three force values share the one factor u.PoissonRatio; ThermalE and WeightLoad
            ' are not scaled.
            Prestress *= u.PoissonRatio
            PaccidentH *= u.PoissonRatio
            PaccidentY *= u.PoissonRatio
            ' Rounding runs after scaling, to u.rF decimal places, so it applies to the converted
            ' values.
            If DoRound = True Then
                Prestress = Math.Round(Prestress, u.rF)
                PaccidentY = Math.Round(PaccidentY, u.rF)
                PaccidentH = Math.Round(PaccidentH, u.rF)
            End If
            If ConvertTemp = True Then
                ' ConvertToC picks Fahrenheit to Celsius; otherwise the value goes Celsius to
                ' Fahrenheit.
                If ConvertToC = True Then
                    Temperature = GeometryHelpers.Temperature_ConvertFtoC(Temperature)
                Else
                    Temperature = GeometryHelpers.Temperature_ConvertCtoF(Temperature)
                End If

                If DoRound = True Then
                    ' Temperature rounds to the digit count from BinaryResources.GetInt(3), not to
                    ' u.rF.
                    Temperature = Math.Round(Temperature, BinaryResources.GetInt(3))
                End If

            End If
        End Sub
        Public Function Clone() As SupportStage

            ' Every copied field is an Integer, Boolean or Double, so the copy shares no state
            ' with this instance.
            Clone = New SupportStage With {
                .MyN = MyN,
                .IsActive = IsActive,
                .IsPrestressed = IsPrestressed,
                .Prestress = Prestress,
                .ThermalE = ThermalE,
                .Temperature = Temperature,
                .TreatSlabAsPlug = TreatSlabAsPlug,
                .PaccidentH = PaccidentH,
                .PaccidentY = PaccidentY
                }
        End Function
    End Class

End Module
