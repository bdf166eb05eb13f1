' Extends the pile model with in-place unit conversion of its geometric, load and stiffness
' fields, removal of a renderer row, a plug-state test and a depth-to-section lookup. ModifyUnits
' multiplies each stored quantity by a factor from the supplied UnitConversion, then can round
' each one to a digit count taken from the same object. Calling it twice applies the factors
' twice. The bounds in Sections are converted by ModifyUnits and then searched in list order by
' NonHelicalSectionIndex. Errors from the prestress array and from the row removal are caught and
' ignored.
Partial Module CodeTables

    Partial Public Class PileModel

        Public Const DefaultIndex As Integer = 0
        Public Const GeneralTypeBelled As Integer = 2

        Public Capacities() As Double
        Public Const BoredInstall As Integer = 1
        Public Const FlexuralDigitsBase As Integer = 0
        Public Const FlexuralDigitsScale As Integer = 6
        ''' <summary>
        ''' Converted with the same factor as Prestress and rounded to U.rF digits.
        ''' </summary>
        Public BasePileWeight As Double

        Public Sub Erase_HelicalSupport(ByVal iRow As Integer, ByRef SoilL As List(Of CylinderDrawings.PileRenderer), ByRef SPT As SummaryTableBuilder.DesignSection, ByRef dimlin As Boolean)
            Try
                ' An out-of-range iRow throws inside the Try and is swallowed, so the list is left
                ' unchanged; SPT and dimlin are not touched here.
                SoilL.RemoveAt(iRow)
            Catch ex As Exception

            End Try
        End Sub

        Public Sub ModifyUnits(ByVal U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            ' Each length is multiplied in place, so with U.L = 1000 a Lfix of 2.5 becomes 2500;
            ' the factors are not undone on a later call.
            CoordZ *= U.L
            CoordX *= U.L

            Lfix *= U.L
            Lfree *= U.L
            Lexternal *= U.L
            LrcONLY *= U.L
            BelledDiam *= U.L
            BelledHeight *= U.L
            BelledTbase *= U.L
            ShaftGrout_Offset *= U.L
            ' Every branch scales the section bounds and increments the same way, so the sections
            ' are converted whatever the value of GeneralType is.
            Select Case GeneralType
                Case Is = PileModel.DefaultIndex
                    If Sections.Count > 0 Then
                        For i As Integer = 1 To Sections.Count
                            Sections(i - 1).LowerBound *= U.L
                            Sections(i - 1).UpperBound *= U.L
                            Sections(i - 1).Increment *= U.L
                        Next
                    End If
                Case Is = PileModel.DefaultSectionCode
                    If Sections.Count > 0 Then
                        For i As Integer = 1 To Sections.Count
                            Sections(i - 1).LowerBound *= U.L
                            Sections(i - 1).UpperBound *= U.L
                            Sections(i - 1).Increment *= U.L
                        Next
                    End If
                Case Else
                    If Sections.Count > 0 Then
                        For i As Integer = 1 To Sections.Count
                            Sections(i - 1).LowerBound *= U.L
                            Sections(i - 1).UpperBound *= U.L
                            Sections(i - 1).Increment *= U.L
                        Next
                    End If
            End Select
            UltimateHorizontalLoad *= U.L
            UltimateVerticalLoad *= U.L
            Spacing *= U.L
            ' The stiffness values use their own factors rather than U.L, and FlexuralRigidity
            ' takes the product of two factors.
            AxialRigidity *= U.PoissonRatio
            FlexuralRigidity *= U.E * U.SecondMoment
            ShaftGroutDiameter *= U.Dx

            Try
                ' If Prestress is Nothing, GetUpperBound throws before BasePileWeight is scaled,
                ' so neither one is converted.
                Dim upper As Integer = Prestress.GetUpperBound(0)
                BasePileWeight *= U.PoissonRatio
                For j As Integer = 0 To upper
                    Prestress(j) *= U.PoissonRatio
                Next
            Catch ex As Exception

            End Try

            For Each fin As PileFinModule.PileFinArrangement In MyFins
                fin.Offset *= U.L
            Next

            ' Math.Round with a digit count rounds halves to even, so 0.125 at 2 digits gives
            ' 0.12. The digit counts must lie between 0 and 15.
            If DoRound Then
                CoordZ = Math.Round(CoordZ, U.h)
                CoordX = Math.Round(CoordX, U.h)
                Lfix = Math.Round(Lfix, U.h)
                Lfree = Math.Round(Lfree, U.h)
                Lexternal = Math.Round(Lexternal, U.h)
                LrcONLY = Math.Round(LrcONLY, U.h)
                UltimateHorizontalLoad = Math.Round(UltimateHorizontalLoad, U.h)
                UltimateVerticalLoad = Math.Round(UltimateVerticalLoad, U.h)
                BelledDiam = Math.Round(BelledDiam, U.h)
                BelledHeight = Math.Round(BelledHeight, U.h)
                BelledTbase = Math.Round(BelledTbase, U.h)
                Spacing = Math.Round(Spacing, U.h)
                ShaftGroutDiameter = Math.Round(ShaftGroutDiameter, U.i)
                ShaftGrout_Offset = Math.Round(ShaftGrout_Offset, U.h)
                AxialRigidity = Math.Round(AxialRigidity, U.rF)
                ' The digit count here is the product U.q * U.r, so it must also fall within the
                ' 0–15 range.
                FlexuralRigidity = Math.Round(FlexuralRigidity, U.q * U.r)
                Try
                    BasePileWeight = Math.Round(BasePileWeight, U.rF)
                    For j As Integer = 0 To Prestress.GetUpperBound(0)
                        Prestress(j) = Math.Round(Prestress(j), U.rF)
                    Next
                Catch ex As Exception

                End Try
                For Each fin As PileFinModule.PileFinArrangement In MyFins
                    fin.Offset = Math.Round(fin.Offset, U.h)

                Next
            End If

        End Sub

        Public Function PileTipIsPlugged() As Boolean
            ' Any positive condition counts as plugged, while zero or a negative value does not.
            If PileTipPlugCondition > 0 Then
                Return True
            Else

                Return (False)
            End If
        End Function


        Public Function NonHelicalSectionIndex(ByVal z As Double) As Integer  'restituisce l'indice della sezione in Sections che contiene il valore di z altrimenti restituisce l'Id della prima sezione di Sections
            Dim i As Integer
            For j As Integer = 1 To Sections.Count
                ' Both bounds are inclusive, so at a shared boundary the earlier section wins:
                ' with sections [0,5] and [5,10], z = 5 gives the first section's index.
                If z <= Sections(j - 1).UpperBound And z >= Sections(j - 1).LowerBound Then
                    i = Sections(j - 1).NonHelicalIndex
                    Return (i)
                End If
            Next
            ' This fallback needs at least one section in Sections.
            i = Sections(0).NonHelicalIndex
            Return (i)
        End Function


    End Class

End Module
