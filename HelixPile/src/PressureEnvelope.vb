' Computes a value at a given depth from an envelope made of three fields (Span, BreakDepth,
' LowerPressure) and writes each step of the working into a FractionBuilder as formatted formula
' lines. ReturnFromDepth picks one of three results: a Span-based value when the depth is no
' greater than a stored threshold, a LowerPressure-based value at or past BreakDepth, or a
' straight-line blend of the two in between. Clone copies the three fields into a new envelope.
' ModifyUnits rescales only BreakDepth.
Imports System.Math
Partial Module AnchorModule
    Partial Public Class PressureEnvelope
        ''' <summary>
        ''' None of the ByRef arguments is reassigned here, and Pr only has lines appended to it.
        ''' Values passed to Pr are rounded to BinaryResources.GetInt(2) digits, but the returned
        ''' Double is not rounded.
        ''' </summary>
        Function ReturnFromDepth(ByRef Depth As Double, ByRef UpperFactor As Double, ByRef LowerFactor As Double, ByRef Pr As FormulaFormatting.FractionBuilder, ByRef Cx As Integer, ByRef UnitText As String) As Double
            ' Cx selects how the factors are applied: Case 0 scales Span by UpperFactor, and the
            ' other case scales both ends by LowerFactor.
            Select Case Cx
                Case 0
                    Pr.Add_SimpleText(TextDecoder.Decode("", 63716))
                    ' At or below this stored threshold, the result depends only on Span and the
                    ' factor, whatever BreakDepth holds.
                    If Depth <= BinaryResources.GetDouble(8) Then
                        Dim Ys As Double = Me.Span * UpperFactor
                        Pr.Add_TwoParameterMultiply(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 60368), TextDecoder.Decode("", 58509), TextDecoder.Decode("", 59332), TextDecoder.Decode("", 62645), Round(Ys, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58916), Round(Me.Span, BinaryResources.GetInt(2)), Round(UpperFactor, BinaryResources.GetInt(2)))
                        Return Ys
                    Else
                        ' The BreakDepth line goes into Pr before the comparison, so it appears in
                        ' both the lower and the blended working.
                        Pr.Add_SimpleEqual(TextDecoder.Decode("", 61569), TextDecoder.Decode("", 61481), Round(Me.BreakDepth, BinaryResources.GetInt(2)) & UnitText, TextDecoder.Decode("", 58942))
                        ' At or past BreakDepth, the result no longer depends on Depth.
                        If Depth >= Me.BreakDepth Then
                            Dim Ys As Double = Me.LowerPressure * LowerFactor
                            Pr.Add_TwoParameterMultiply(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 60310), TextDecoder.Decode("", 62941), TextDecoder.Decode("", 59332), TextDecoder.Decode("", 62661), Round(Ys, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58310), Round(Me.LowerPressure, BinaryResources.GetInt(2)), Round(LowerFactor, BinaryResources.GetInt(2)))
                            Return Ys
                        Else
                            ' This is reached only when Depth is below BreakDepth, so the division
                            ' uses a BreakDepth greater than Depth. The weight l then shrinks as
                            ' Depth approaches BreakDepth.
                            Dim l As Double = BinaryResources.GetDouble(9) - Depth / Me.BreakDepth
                            Pr.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 59759), TextDecoder.Decode("", 59759), "", TextDecoder.Decode("", 63335), TextDecoder.Decode("", 61569), "", TextDecoder.Decode("", 61569), TextDecoder.Decode("", 61481), Round(l, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63608))
                            ' Zn is the lower value plus l times the gap up to the upper value.
                            ' For example, Span=10, UpperFactor=1.5, LowerPressure=4,
                            ' LowerFactor=2 and l=0.25 give 8 + 0.25*(15-8) = 9.75.
                            Dim Zn As Double = Me.LowerPressure * LowerFactor + l * (Me.Span * UpperFactor - Me.LowerPressure * LowerFactor)
                            Pr.Add_SimpleEqual(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 58509), Round(Me.Span, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60901))
                            Pr.Add_SimpleEqual(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 62941), Round(Me.LowerPressure, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57626))
                            Pr.Add_FiveParameterAdd(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 58845), TextDecoder.Decode("", 62941), "", TextDecoder.Decode("", 61177), TextDecoder.Decode("", 60160), TextDecoder.Decode("", 58509), "", "", TextDecoder.Decode("", 59332), TextDecoder.Decode("", 62645), "", TextDecoder.Decode("", 63335), TextDecoder.Decode("", 58955), TextDecoder.Decode("", 62941), "", "", TextDecoder.Decode("", 59341), "", "", Round(Zn, BinaryResources.GetInt(2)), "")
                            Return Zn
                        End If
                    End If
                ' This branch mirrors Case 0, but Span is multiplied by LowerFactor, and
                ' UpperFactor is not used.
                Case BinaryResources.GetInt(0)
                    Pr.Add_SimpleText(TextDecoder.Decode("", 61137))
                    If Depth <= BinaryResources.GetDouble(8) Then
                        ' The same threshold test applies here, and the result is Span times
                        ' LowerFactor.
                        Dim Ys As Double = Me.Span * LowerFactor
                        Pr.Add_TwoParameterMultiply(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 60368), TextDecoder.Decode("", 58509), TextDecoder.Decode("", 59332), TextDecoder.Decode("", 62661), Round(Ys, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58916), Round(Me.Span, BinaryResources.GetInt(2)), Round(LowerFactor, BinaryResources.GetInt(2)))
                        Return Ys
                    Else
                        Pr.Add_SimpleEqual(TextDecoder.Decode("", 61569), TextDecoder.Decode("", 61481), Round(Me.BreakDepth, BinaryResources.GetInt(2)) & UnitText, TextDecoder.Decode("", 58942))
                        If Depth >= Me.BreakDepth Then
                            Dim Ys As Double = Me.LowerPressure * LowerFactor
                            Pr.Add_TwoParameterMultiply(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 60310), TextDecoder.Decode("", 62941), TextDecoder.Decode("", 59332), TextDecoder.Decode("", 62661), Round(Ys, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58310), Round(Me.LowerPressure, BinaryResources.GetInt(2)), Round(LowerFactor, BinaryResources.GetInt(2)))
                            Return Ys
                        Else
                            Dim l As Double = BinaryResources.GetDouble(9) - Depth / Me.BreakDepth
                            Pr.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 59759), TextDecoder.Decode("", 59759), "", TextDecoder.Decode("", 63335), TextDecoder.Decode("", 61569), "", TextDecoder.Decode("", 61569), TextDecoder.Decode("", 61481), Round(l, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63608))
                            ' Both ends share LowerFactor, so the gap is (Span - LowerPressure) *
                            ' LowerFactor. For example, Span=10, LowerPressure=4, LowerFactor=2
                            ' and l=0.25 give 8 + 0.25*6*2 = 11.
                            Dim Zn As Double = Me.LowerPressure * LowerFactor + l * (Me.Span - Me.LowerPressure) * LowerFactor
                            Pr.Add_SimpleEqual(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 58509), Round(Me.Span, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58784))
                            Pr.Add_SimpleEqual(TextDecoder.Decode("", 58955), TextDecoder.Decode("", 62941), Round(Me.LowerPressure, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57626))
                            Pr.Add_FiveParameterAdd(TextDecoder.Decode("", 59332), TextDecoder.Decode("", 60934), TextDecoder.Decode("", 58845), TextDecoder.Decode("", 62941), "", TextDecoder.Decode("", 61177), TextDecoder.Decode("", 58845), TextDecoder.Decode("", 59759), "", "", TextDecoder.Decode("", 60160), TextDecoder.Decode("", 58509), "", TextDecoder.Decode("", 63335), TextDecoder.Decode("", 58955), TextDecoder.Decode("", 62941), "", "", TextDecoder.Decode("", 61466), "", "", Round(Zn, BinaryResources.GetInt(2)), "")
                            Return Zn
                        End If
                    End If
            End Select
            ' When Cx matches neither case, Nothing converts to 0.0 for a Double, and nothing is
            ' written to Pr.
            Return Nothing
        End Function
        ''' <summary>
        ''' The three Double fields are copied by value, so changing the clone, for instance through
        ''' ModifyUnits, leaves this envelope unchanged.
        ''' </summary>
        Function Clone() As PressureEnvelope
            Dim V As New PressureEnvelope With {.Span = Me.Span, .BreakDepth = Me.BreakDepth, .LowerPressure = Me.LowerPressure}
            Return V
        End Function
        ''' <summary>
        ''' Only BreakDepth is converted. Span and LowerPressure keep their current values, so a
        ''' caller converting those must do it elsewhere.
        ''' </summary>
        Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            ' BreakDepth is multiplied by U.L and, when DoRound is set, rounded to U.h decimal
            ' places. Calling this twice applies the factor twice.
            Me.BreakDepth *= U.L
            If DoRound Then Me.BreakDepth = Round(Me.BreakDepth, U.h)
        End Sub
    End Class
End Module
