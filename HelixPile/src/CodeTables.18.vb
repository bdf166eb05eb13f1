Partial Module CodeTables
    Partial Public Class WorkHandler

        Public Const a As Integer = 0
        ' Acceleration of gravity (m/s2), as the other modules' Gravity constants; the retaining wall's
        ' neutral vertical stress divides it by the project's ProjectInfo.v in metric runs.
        Public Const g As Double = 9.81

        ''' <summary>
        ''' Maps a zero-based position to a bottom clean-out code string. Indexes 0 through 6 each
        ''' have their own Case. Any other index, negative ones included, takes the Case Else value,
        ''' so the lookup never throws for an out-of-range index.
        ''' </summary>
        Public Shared Function BottomCleanOutCode(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case 3 : Return ""
                Case 4 : Return ""
                Case 5 : Return ""
                Case 6 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Returns the description text for the same 0 to 6 positions as BottomCleanOutCode. Only
        ''' the shared index ties a description to its code, so keep both Select blocks in step when
        ''' adding or reordering entries.
        ''' </summary>
        Public Shared Function BottomCleanOutDescription(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case 3 : Return ""
                Case 4 : Return ""
                Case 5 : Return ""
                Case 6 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Turns a code string back into an integer constant, the reverse direction of the index
        ''' lookups above. The returned constants are a separate numbering, since values such as 15,
        ''' 16 and 17 appear, and they are not the 0 to 6 positions used by BottomCleanOutCode.
        ''' </summary>
        Public Shared Function GetBottomCleanOutConstant(ByVal code As String) As Integer

            ' A Nothing code yields 1, the same result as an unmatched code in Case Else. This
            ' lookup therefore gives no way to tell a missing code from an unknown one.
            If code Is Nothing Then Return 1
            ' Trimming and upper-casing first makes the match ignore surrounding spaces and letter
            ' case. Case labels must therefore be written in upper case with no padding, or they
            ' can never match.
            Dim key As String = code.Trim.ToUpper
            ' Select Case takes the first Case whose label equals the key, so when two labels are
            ' equal only the earlier one's constant can be returned.
            Select Case key
                Case "" : Return 1
                Case "" : Return 0
                Case "" : Return 3
                Case "" : Return 2
                Case "" : Return 15
                Case "" : Return 16
                Case "" : Return 17
                Case Else : Return 1
            End Select

        End Function

        ''' <summary>
        ''' Index-to-code lookup for concrete placement, with entries at 0, 1 and 2. Every other
        ''' index returns the Case Else value instead of failing.
        ''' </summary>
        Public Shared Function ConcretePlacementCode(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Description counterpart of ConcretePlacementCode over the same three indexes. Both must
        ''' change together, because only the index links a code to its text.
        ''' </summary>
        Public Shared Function ConcretePlacementDescription(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Reverse lookup from a concrete placement code to an integer constant. The code is
        ''' normalized the same way as in GetBottomCleanOutConstant.
        ''' </summary>
        Public Shared Function GetConcretePlacementConstant(ByVal code As String) As Integer

            ' Nothing maps to 1 here, while an unmatched code falls to Case Else and returns -1.
            ' Unlike the bottom clean-out lookup, a result of -1 separates an unrecognized code
            ' from a missing one.
            If code Is Nothing Then Return 1
            Dim key As String = code.Trim.ToUpper
            Select Case key
                Case "" : Return 1
                Case "" : Return 1
                Case "" : Return 0
                Case "" : Return 3
                Case Else : Return -1
            End Select

        End Function

        ''' <summary>
        ''' Index-to-code table for construction methods, with its own Case for each index from 0
        ''' through 23. Any other index takes Case Else.
        ''' </summary>
        Public Shared Function ConstructionMethodCode(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case 3 : Return ""
                Case 4 : Return ""
                Case 5 : Return ""
                Case 6 : Return ""
                Case 7 : Return ""
                Case 8 : Return ""
                Case 9 : Return ""
                Case 10 : Return ""
                Case 11 : Return ""
                Case 12 : Return ""
                Case 13 : Return ""
                Case 14 : Return ""
                Case 15 : Return ""
                Case 16 : Return ""
                Case 17 : Return ""
                Case 18 : Return ""
                Case 19 : Return ""
                Case 20 : Return ""
                Case 21 : Return ""
                Case 22 : Return ""
                Case 23 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Descriptions for construction methods. Cases run from 0 through 22, and any other index,
        ''' including 23 and negatives, takes the Case Else value.
        ''' </summary>
        Public Shared Function ConstructionMethodDescription(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case 3 : Return ""
                Case 4 : Return ""
                Case 5 : Return ""
                Case 6 : Return ""
                Case 7 : Return ""
                Case 8 : Return ""
                Case 9 : Return ""
                Case 10 : Return ""
                Case 11 : Return ""
                Case 12 : Return ""
                Case 13 : Return ""
                Case 14 : Return ""
                Case 15 : Return ""
                Case 16 : Return ""
                Case 17 : Return ""
                Case 18 : Return ""
                Case 19 : Return ""
                Case 20 : Return ""
                Case 21 : Return ""
                Case 22 : Return ""
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Foundation type for each construction method index. Cases 0 through 23 line up with
        ''' ConstructionMethodCode, so one index selects both a method's code and its foundation
        ''' type.
        ''' </summary>
        Public Shared Function ConstructionMethodFoundationType(ByVal index As Integer) As String

            Select Case index
                Case 0 : Return ""
                Case 1 : Return ""
                Case 2 : Return ""
                Case 3 : Return ""
                Case 4 : Return ""
                Case 5 : Return ""
                Case 6 : Return ""
                Case 7 : Return ""
                Case 8 : Return ""
                Case 9 : Return ""
                Case 10 : Return ""
                Case 11 : Return ""
                Case 12 : Return ""
                Case 13 : Return ""
                Case 14 : Return ""
                Case 15 : Return ""
                Case 16 : Return ""
                Case 17 : Return ""
                Case 18 : Return ""
                Case 19 : Return ""
                Case 20 : Return ""
                Case 21 : Return ""
                Case 22 : Return ""
                Case 23 : Return ""
                Case Else : Return ""
            End Select

        End Function

    End Class
End Module
