Imports System.Math

Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis


        ''' <summary>
        ''' Picks a footing's slope load factor from two code values, F_LP and F_LPfavor. A
        ''' combination can override the choice; otherwise a geometric zone test decides. The result
        ''' is optionally divided by ZLF, and the trace is appended to msgW.
        ''' </summary>
        Public Function LoadFactorSlope_Footing(ByRef Nds As Integer, ByRef Fi As FootingModule.Footing, ByRef FIndex As Integer, ByRef FL As SummaryTableBuilder.DesignSection, ByRef UseLoadCombination As Boolean, ByRef SoilData As SoilCodeDefaults.SoilCodeSet, ByRef omuIndex As Integer, ByRef msgW As String, ByRef FIActiveIndex As Integer, ByRef UseZLF As Boolean, ByRef ZLF As Double, ByRef Hstar As Double, ByRef cLFPar As Double) As Double

            Dim sMsg As String
            ' All three factors start from BinaryResources.GetDouble(9). When code factors are not
            ' used, kPerfavorable keeps this value, so both candidates are then equal.
            Dim kMin As Double = BinaryResources.GetDouble(9)
            Dim kIndex As Integer = -1

            Dim kPerfavorable As Double = BinaryResources.GetDouble(9)
            Dim LoadFactorMin As Double = BinaryResources.GetDouble(9)
            Dim UBomx As Integer

            ' Clamps Nds to the last index of Fi.IsActive, so the pressure lookups below never
            ' read past the active stages.
            Dim MaxUBFIND As Integer = Min(Nds, Fi.IsActive.GetUpperBound(0))

            sMsg &= TextDecoder.Decode("", 63621)
            sMsg = sMsg & "INI - LoadFactorSlope_Footing:" & Nds & "C:" & FIndex & TextDecoder.Decode("", 62228) & Fi.Name & TextDecoder.Decode("", 59227) & Round(Fi.BaseElevation, 3) & TextDecoder.Decode("", 60005) & Round(Fi.CenterX, 3) & TextDecoder.Decode("", 59138) & Round(Fi.CenterY, 3) & TextDecoder.Decode("", 61032) & Round(Fi.Pressures(MaxUBFIND), 3) & TextDecoder.Decode("", 63621)

            If UseLoadCombination Then
                kMin = SoilData.Cases(omuIndex).F_LP
                kPerfavorable = SoilData.Cases(omuIndex).F_LPfavor
            Else
                kMin = BinaryResources.GetDouble(9)
            End If
            LoadFactorMin = kMin

            Dim ZonereductFS As Double
            Dim ApplyZoneReduction As Boolean = True

            If FL.UseLoadCombination And (FL.LoadCombinationIndex < 0) = False Then
                Try
                    UBomx = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    kIndex = FL.LoadCombinationIndex
                    If kIndex > UBomx Then
                        sMsg = sMsg & TextDecoder.Decode("", 62235) & FL.LoadCombinationIndex & TextDecoder.Decode("", 60430) & UBomx & TextDecoder.Decode("", 63621)
                        sMsg &= TextDecoder.Decode("", 60879)
                    Else
                        ' The three defined choices fix the factor and switch off the zone test:
                        ' uNotDefined gives GetDouble(8), uDefault gives kMin and uYes gives
                        ' kPerfavorable. A value of uno, any other value, an index past the end or
                        ' an exception leaves the zone test to decide.
                        Select Case FootingLoadFactors.LoadCombinations(kIndex).FootingFactors(FIndex).Factor
                            Case stdYNDefault.uNotDefined
                                LoadFactorMin = BinaryResources.GetDouble(8)
                                sMsg = sMsg & TextDecoder.Decode("", 61359) & kIndex & TextDecoder.Decode("", 61568)
                                ApplyZoneReduction = False
                            Case stdYNDefault.uDefault
                                LoadFactorMin = kMin
                                sMsg = sMsg & TextDecoder.Decode("", 57937) & kIndex & TextDecoder.Decode("", 59098) & LoadFactorMin & TextDecoder.Decode("", 63621)
                                ApplyZoneReduction = False
                            Case stdYNDefault.uYes
                                LoadFactorMin = kPerfavorable
                                sMsg = sMsg & TextDecoder.Decode("", 59705) & kIndex & TextDecoder.Decode("", 59098) & LoadFactorMin & TextDecoder.Decode("", 63621)
                                ApplyZoneReduction = False
                            Case stdYNDefault.uno
                                sMsg = sMsg & TextDecoder.Decode("", 58032) & kIndex & TextDecoder.Decode("", 57344)
                        End Select
                    End If
                Catch ex As Exception
                    sMsg = sMsg & TextDecoder.Decode("", 62235) & FL.LoadCombinationIndex & TextDecoder.Decode("", 61738)
                    sMsg &= TextDecoder.Decode("", 60879)
                End Try
            End If

            If ApplyZoneReduction Then
                ' Lever product of the footing pressure about Hstar, signed by FIActiveIndex. For
                ' example, Hstar 12, CenterX 9, pressure 50 and FIActiveIndex -1 give -150. A
                ' product at or below GetDouble(8) selects kMin, and anything higher selects
                ' kPerfavorable. A FIActiveIndex of 0 always yields a product of 0.
                ZonereductFS = (Hstar - Fi.CenterX) * Fi.Pressures(MaxUBFIND)
                ZonereductFS *= FIActiveIndex
                If ZonereductFS <= BinaryResources.GetDouble(8) Then
                    LoadFactorMin = kMin
                Else
                    LoadFactorMin = kPerfavorable
                End If
            End If

            ' ZonereductFS is reused to keep the factor before division for the message; this is
            ' Double division by ZLF.
            If UseZLF Then
                ZonereductFS = LoadFactorMin
                LoadFactorMin /= ZLF
                sMsg = sMsg & TextDecoder.Decode("", 62647) & Round(ZonereductFS, 3) & TextDecoder.Decode("", 63695) & Round(ZLF, 3) & TextDecoder.Decode("", 62206) & Round(LoadFactorMin, 3) & TextDecoder.Decode("", 63621)
            End If

            sMsg = sMsg & TextDecoder.Decode("", 58908) & FIndex & TextDecoder.Decode("", 60109)
            ' msgW is passed ByRef and grows by one message block per footing call.
            msgW = msgW & sMsg

            Return LoadFactorMin

        End Function


    End Class


    ' The footing load factor choice of a load combination (not defined, default, favourable yes, no). No file
    ' numbers it, so the choices follow the order the footing check lists them.
    Public Enum stdYNDefault
        ''' <summary>
        ''' The Select in LoadFactorSlope_Footing matches the combination's footing Factor against
        ''' these four members.
        ''' </summary>
        uNotDefined = 0
        uDefault = 1
        uYes = 2
        uno = 3
    End Enum
End Module
