''' <summary>
''' Keeps one set of lower and upper bounds for soil and shell results and hands them out by a
''' numeric variable code. Every field starts at the same default value, and Reset returns it there,
''' so one object can be reused across computations. Four lookup functions map a code to a field.
''' The soil pair answers codes 6 to 8 with the X, Y and Z bounds. The shell pair answers codes 3
''' and 4 with the first and second shell bounds, and codes 8 to 10 with the X, Y and Z bounds.
''' </summary>
Module SoilLimits

    Public Class SoilBounds
        ''' <summary>
        ''' X and Y are stored as a minimum plus Dxmax or Dymax, while Z has MinZ and MaxZ; the
        ''' getters below pair MinX with Dxmax and MinY with Dymax as the lower and upper ends of a
        ''' range.
        ''' </summary>
        Public MinX As Double = BinaryResources.GetDouble(8)
        Public Dxmax As Double = BinaryResources.GetDouble(8)
        Public MinY As Double = BinaryResources.GetDouble(8)
        Public Dymax As Double = BinaryResources.GetDouble(8)
        Public MinZ As Double = BinaryResources.GetDouble(8)
        Public MaxZ As Double = BinaryResources.GetDouble(8)
        Public MaxShellFirst As Double = BinaryResources.GetDouble(8)
        Public MinShellFirst As Double = BinaryResources.GetDouble(8)
        Public MaxShellSecond As Double = BinaryResources.GetDouble(8)
        Public MinShellSecond As Double = BinaryResources.GetDouble(8)
        Public ReservedValueA As Double = BinaryResources.GetDouble(8)
        Public ReservedValueB As Double = BinaryResources.GetDouble(8)

        Public ReservedValueC As Double = BinaryResources.GetDouble(8)
        Public ReservedValueD As Double = BinaryResources.GetDouble(8)
        Public ReservedValueE As Double = BinaryResources.GetDouble(8)
        Public ReservedValueF As Double = BinaryResources.GetDouble(8)
        Public ReservedValueG As Double = BinaryResources.GetDouble(8)
        Public ReservedValueH As Double = BinaryResources.GetDouble(8)
        ''' <summary>
        ''' Left empty because every field already gets its starting value from its own initializer.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' Sets all eighteen fields back to the initial default, reserved ones included, so bounds
        ''' from an earlier pass do not carry into the next one.
        ''' </summary>
        Sub Reset()
            MinX = BinaryResources.GetDouble(8)
            Dxmax = BinaryResources.GetDouble(8)
            MinY = BinaryResources.GetDouble(8)
            Dymax = BinaryResources.GetDouble(8)
            MinZ = BinaryResources.GetDouble(8)
            MaxZ = BinaryResources.GetDouble(8)
            MaxShellFirst = BinaryResources.GetDouble(8)
            MinShellFirst = BinaryResources.GetDouble(8)
            MaxShellSecond = BinaryResources.GetDouble(8)
            MinShellSecond = BinaryResources.GetDouble(8)
            ReservedValueA = BinaryResources.GetDouble(8)
            ReservedValueB = BinaryResources.GetDouble(8)
            ReservedValueE = BinaryResources.GetDouble(8)
            ReservedValueF = BinaryResources.GetDouble(8)
            ReservedValueG = BinaryResources.GetDouble(8)
            ReservedValueH = BinaryResources.GetDouble(8)
            ReservedValueC = BinaryResources.GetDouble(8)
            ReservedValueD = BinaryResources.GetDouble(8)
        End Sub
        ''' <summary>
        ''' With no declared return type the function returns Object. For codes without a bound it
        ''' returns Nothing, which a numeric conversion by the caller turns into zero, so an
        ''' unassigned code reads the same as a zero bound.
        ''' </summary>
        Function getmaxSoilValue(ByRef variable As Integer)
            Select Case variable
                Case 0
                    Return Nothing
                Case 1
                    Return Nothing
                Case 2
                    Return Nothing
                Case 3
                    Return Nothing
                Case 4
                    Return Nothing
                Case 5
                    Return Nothing
                ' Soil codes 6, 7 and 8 are the X, Y and Z results; for example, code 7 returns
                ' Dymax here and MinY from getminSoilValue.
                Case 6
                    Return Dxmax
                Case 7
                    Return Dymax
                Case 8
                    Return MaxZ
                Case 9
                    Return Nothing
                Case 10
                    Return Nothing
                Case 11
                    Return Nothing
                Case 12
                    Return Nothing
                Case 13
                    Return Nothing
                Case 14
                    Return Nothing
                ' Codes outside 0 to 14 fall through to a fixed integer from BinaryResources
                ' rather than Nothing.
                Case Else
                    Return BinaryResources.GetInt(1)
            End Select
        End Function
        ''' <summary>
        ''' Mirrors getmaxSoilValue code for code and returns the lower end of the same quantity, so
        ''' a caller fetches both ends of a range with one code.
        ''' </summary>
        Function getminSoilValue(ByRef variable As Integer)
            Select Case variable
                Case 0
                    Return Nothing
                Case 1
                    Return Nothing
                Case 2
                    Return Nothing
                Case 3
                    Return Nothing
                Case 4
                    Return Nothing
                Case 5
                    Return Nothing
                Case 6
                    Return MinX
                Case 7
                    Return MinY
                Case 8
                    Return MinZ
                Case 9
                    Return Nothing
                Case 10
                    Return Nothing
                Case 11
                    Return Nothing
                Case 12
                    Return Nothing
                Case 13
                    Return Nothing
                Case 14
                    Return Nothing
                Case Else
                    Return BinaryResources.GetInt(1)
            End Select
        End Function
        ''' <summary>
        ''' Shell codes are numbered differently from soil codes: X, Y and Z sit at 8, 9 and 10 here
        ''' rather than 6, 7 and 8, so the same quantity needs a different code depending on which
        ''' pair of getters is called.
        ''' </summary>
        Function getminValueShell(ByRef variable As Integer)
            Select Case variable
                Case 0
                    Return Nothing
                Case 1
                    Return Nothing
                Case 2
                    Return Nothing
                ' Codes 3 and 4 are the only ones that reach the shell-specific bounds.
                Case 3
                    Return MinShellFirst
                Case 4
                    Return MinShellSecond
                Case 5
                    Return Nothing
                Case 6
                    Return Nothing
                Case 7
                    Return Nothing
                Case 8
                    Return MinX
                Case 9
                    Return MinY
                Case 10
                    Return MinZ
                Case 11
                    Return Nothing
                Case 12
                    Return Nothing
                Case 13
                    Return Nothing
                ' The explicit cases stop at 13 here, so code 14 already takes the default branch,
                ' unlike in the soil getters.
                Case Else
                    Return BinaryResources.GetInt(1)
            End Select
        End Function
        ''' <summary>
        ''' Mirrors getminValueShell and returns the upper end for the same shell codes; code 9, for
        ''' instance, gives Dymax, which pairs with MinY.
        ''' </summary>
        Function getmaxValueShell(ByRef variable As Integer)
            Select Case variable
                Case 0
                    Return Nothing
                Case 1
                    Return Nothing
                Case 2
                    Return Nothing
                Case 3
                    Return MaxShellFirst
                Case 4
                    Return MaxShellSecond
                Case 5
                    Return Nothing
                Case 6
                    Return Nothing
                Case 7
                    Return Nothing
                ' Code 8 returns Dxmax, the partner of MinX, which getminValueShell returns for
                ' the same code.
                Case 8
                    Return Dxmax
                Case 9
                    Return Dymax
                Case 10
                    Return MaxZ
                Case 11
                    Return Nothing
                Case 12
                    Return Nothing
                Case 13
                    Return Nothing
                Case Else
                    Return BinaryResources.GetInt(1)
            End Select
        End Function
    End Class

End Module
