' Converts a helical pile's stored lengths, stiffnesses, weight, prestress and fin offsets into
' other units by multiplying each by a factor from the unit-conversion object, and can then round
' them to that object's digit counts. It also reports whether the pile tip is plugged and finds
' which non-helical section holds a given position. ModifyUnits changes the fields in place, so
' calling it twice applies the factors twice.
Option Explicit On
Partial Module MOD_Helical

    Partial Public Class Helical_Pile

        Public Sub ModifyUnits(ByVal U As UnitConversions.UnitConversion, ByVal DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)

            Z *= U.L
            X *= U.L
            Lfix *= U.L
            Lfree *= U.L
            Lexternal *= U.L
            LrcONLY *= U.L
            BelledDiam *= U.L
            BelledHeight *= U.L
            BelledTbase *= U.L

            '15/08/2018
            Select Case GeneralType
                Case 0
                    ' All three branches scale the section start, end and step lengths the same
                    ' way; an empty list leaves nothing to scale.
                    For i As Integer = 1 To Li.Count
                        Li(i - 1).Li *= U.L
                        Li(i - 1).Lf *= U.L
                        Li(i - 1).dL *= U.L
                    Next
                Case 1
                    If Li.Count > 0 Then
                        For i As Integer = 1 To Li.Count
                            Li(i - 1).Li *= U.L
                            Li(i - 1).Lf *= U.L
                            Li(i - 1).dL *= U.L
                        Next
                    Else

                    End If
                Case Else
                    If Li.Count > 0 Then
                        For i As Integer = 1 To Li.Count
                            Li(i - 1).Li *= U.L
                            Li(i - 1).Lf *= U.L
                            Li(i - 1).dL *= U.L
                        Next
                    Else

                    End If
            End Select
            '-------------------------

            LuH *= U.L
            LuV *= U.L
            S *= U.L

            ' EA, pile weight and prestress all take the factor named PoissonRatio, while EI takes
            ' the product of the modulus and second-moment factors.
            EA *= U.PoissonRatio
            EI *= (U.E * U.SecondMoment)
            ShaftGroutDiameter *= U.Dx

            '2014/06/30 ----------------------------------------------------
            Try
                ' Prestress is walked by stage count; if an exception arises partway, the
                ' remaining entries stay unscaled and the method goes on.
                Dim last As Integer = DS.Stages.Count - 1
                PileWeight *= U.PoissonRatio
                For i As Integer = 0 To last
                    Prestress(i) *= U.PoissonRatio
                Next
            Catch ex As Exception

            End Try
            '-------------------------------------------------------------------------------

            For Each CCF As PileFinModule.PileFinArrangement In MyFins
                CCF.Offset *= U.L
            Next

            ' Rounding runs only after every value is scaled, so digits apply to converted
            ' numbers; Math.Round throws if a digit count falls outside 0 to 15, and only the
            ' weight and prestress rounding sits inside a Try.
            If DoRound Then
                Z = Math.Round(Z, U.h)
                X = Math.Round(X, U.h)
                Lfix = Math.Round(Lfix, U.h)
                Lfree = Math.Round(Lfree, U.h)
                Lexternal = Math.Round(Lexternal, U.h)
                LrcONLY = Math.Round(LrcONLY, U.h)
                LuH = Math.Round(LuH, U.h)
                LuV = Math.Round(LuV, U.h)

                BelledDiam = Math.Round(BelledDiam, U.h)
                BelledHeight = Math.Round(BelledHeight, U.h)
                BelledTbase = Math.Round(BelledTbase, U.h)

                S = Math.Round(S, U.h)
                ShaftGroutDiameter = Math.Round(ShaftGroutDiameter, U.j)
                EA = Math.Round(EA, U.rF)
                EI = Math.Round(EI, U.ModulusDigits * U.r)

                Try
                    PileWeight = Math.Round(PileWeight, U.rF)
                    For i As Integer = 0 To DS.Stages.Count - 1
                        Prestress(i) = Math.Round(Prestress(i), U.rF)
                    Next
                Catch ex As Exception

                End Try

                For Each CCF As PileFinModule.PileFinArrangement In MyFins
                    CCF.Offset = Math.Round(CCF.Offset, U.h)
                Next

            End If

        End Sub

        Public Function PileTipIsPlugged() As Boolean
            ' Any positive plug condition counts as plugged; zero or negative does not.
            If Me.PileTipPlugCondition > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function NonHelicalSectionIndex(ByVal lposition As Double) As Integer
            ' Both bounds are inclusive, so a shared boundary goes to the earlier section: with
            ' sections 0–5 and 5–10, position 5 returns the first one's index.
            For i As Integer = 1 To Li.Count
                If lposition <= Li(i - 1).Lf And lposition >= Li(i - 1).Li Then
                    Return Li(i - 1).NonHelicalIndex
                End If
            Next i

            ' Positions outside every section fall back to the first entry, which needs at least
            ' one section to exist.
            Return Li(0).NonHelicalIndex '' Returns first section by default.
        End Function
    End Class

End Module
