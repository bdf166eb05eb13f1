' Translates between text codes read as input and integer constants, and turns integer constants
' back into short codes and readable descriptions. It covers deep foundation element types,
' displacement locations and two families of drive-sequence stages. Each function is a stateless
' Shared lookup built on Select Case, so the functions share no state and can be called in any
' order. The Get...Constant functions trim and upper-case their text before matching and return -1
' for an unknown code. The integer-to-text functions return a fixed default string for values
' outside their table instead of throwing.
Partial Friend Module CodeTables
    Partial Public Class WorkHandler

        Public Const DefaultIndex As Integer = 0
        Public Const ColumnTwentyThree As Integer = 23

        ''' <summary>
        ''' Matching ignores case and surrounding spaces, so " pile cap " returns 2, while any text
        ''' outside the table returns -1.
        ''' </summary>
        Public Shared Function GetDeepFoundationTypeConstant(
                                  ByVal value As String) As Integer 'Integer
            Select Case value
                ' A Select Case test against Nothing uses Visual Basic string equality, under
                ' which Nothing and the empty string are equal, so both return 1 here before Trim
                ' is ever reached.
                Case Nothing
                    Return 1
                Case Else
                    ' Trim runs only after the Nothing check, so it never sees Nothing; a string
                    ' of three spaces trims to "" and also returns 1.
                    Select Case value.Trim.ToUpper
                        Case ""
                            Return 1
                        ' The literal text "1" maps to 0, while the named element types take 2, 3
                        ' and then 15 to 28.
                        Case "1"
                            Return 0
                        Case "PIER"
                            Return 3
                        Case "PILE CAP"
                            Return 2
                        Case "BEAM"
                            Return 15
                        Case "SLABS"
                            Return 16
                        Case "WALLS"
                            Return 17
                        Case "RETAINING WALLS"
                            Return 18
                        Case "FOOTINGS"
                            Return 19
                        Case "WINGWALL"
                            Return 20
                        Case "PILE"
                            Return 21
                        Case "TENDON LONGITUDINAL"
                            Return 22
                        Case "TENDON TRANSVERSAL"
                            Return 23
                        Case "COLUMNS"
                            Return 24
                        Case "ROOF PLATES"
                            Return 25
                        Case "GIRDER CAP"
                            Return 26
                        Case "WING EXTREME BEAMS"
                            Return 27
                        Case "PILE CLUSTER"
                            Return 28
                        Case Else
                            Return -1
                    End Select
            End Select
        End Function

        Public Shared Function DisplacementLocationCode(
                                  ByVal value As Integer) As String 'String
            ' Only 0, 1 and 2 have codes; negative or larger values give "Not_Defined" rather than
            ' an exception.
            Select Case value
                Case 0
                    Return "CIG"
                Case 1
                    Return "P1"
                Case 2
                    Return "P2"
                Case Else
                    Return "Not_Defined"
            End Select
        End Function

        ''' <summary>
        ''' Uses the same three keys and the same kind of fallback as DisplacementLocationCode, so
        ''' any value can be shown both as a code and as its text.
        ''' </summary>
        Public Shared Function DisplacementLocationDescription(
                                ByVal value As Integer) As String
            Select Case value
                Case 0
                    Return "Location of the C.I.G"
                Case 1
                    Return "Location of the first internal parameter"
                Case 2
                    Return "Location of the second internal parameter"
                Case Else
                    Return "Location not defined"
            End Select
        End Function

        Public Shared Function GetDisplacementLocationConstant(
                                ByVal value As String) As Integer 'Integer
            ' Trim is called with no Nothing check, so callers must pass a non-Nothing string;
            ' "p1" upper-cases to "P1" and returns 1.
            Select Case value.Trim.ToUpper
                Case "CIG"
                    Return 0
                Case "P1"
                    Return 1
                Case "P2"
                    Return 3
                Case Else
                    Return -1
            End Select
        End Function

        ''' <summary>
        ''' Covers stage numbers 0 to 8; any other value, including a negative one, falls back to
        ''' "ES", the same code as 0.
        ''' </summary>
        Public Shared Function DriveSequenceCodeShortDescription(
                                  ByVal value As Integer) As String 'String
            Select Case value
                Case 0
                    Return "ES"
                Case 1
                    Return "SP"
                Case 2
                    Return "SPFB"
                Case 3
                    Return "SM"
                Case 4
                    Return "SMFB"
                Case 5
                    Return "EP"
                Case 6
                    Return "EM"
                Case 7
                    ' Entries 7 and 8 are built at run time by TextDecoder.Decode rather than
                    ' written as literals.
                    Return TextDecoder.Decode("", 62879)
                Case 8
                    Return TextDecoder.Decode("", 59911)
                Case Else
                    Return "ES"
            End Select
        End Function

        ''' <summary>
        ''' Parallel to DriveSequenceCodeShortDescription, with the same keys 0 to 8 and the same
        ''' fallback to the value-0 entry, so a short code and its long text stay paired for any
        ''' input.
        ''' </summary>
        Public Shared Function DriveSequenceDescription(
                                  ByVal value As Integer) As String 'String
            Select Case value
                Case 0
                    Return "Elastic Stage"
                Case 1
                    Return "Moment of the First Yielding in Point P1"
                Case 2
                    Return "Moment of the First Yielding in Point P1 far from B Point"
                Case 3
                    Return "Moment of the First Yielding in Point P2"
                Case 4
                    Return "Moment of the First Yielding in Point P2 far from B Point"
                Case 5
                    Return "Moment of the First Yielding in Point P1-P2"
                Case 6
                    Return "Moment of Cracking in Point P1-P2"
                Case 7
                    Return TextDecoder.Decode("", 59344)
                Case 8
                    Return TextDecoder.Decode("", 57634)
                Case Else
                    Return "Elastic Stage"
            End Select
        End Function

        ''' <summary>
        ''' Converts a dotted label to a constant, and a plain label and its M-suffixed form share
        ''' one result, e.g. "3.2" and " 3.2m " both return 15. As in the displacement lookup, a
        ''' Nothing value is not handled because Trim is called first.
        ''' </summary>
        Public Shared Function GetDriveSequenceConstant(
                                  ByVal value As String) As Integer 'Integer
            Select Case value.Trim.ToUpper
                ' A blank label and both spellings of not defined return 1, the same as "1.1".
                Case ""
                    Return 1
                Case "1.1"
                    Return 1
                Case "1.2"
                    Return 0
                Case "1.3"
                    Return 3
                Case "2.1"
                    Return 2
                ' Several labels collapse onto one constant here, so the constant alone cannot
                ' tell which of these six labels was read.
                Case "3.1", "3.1M", "3.2", "3.2M", "3.3", "3.3M"
                    Return 15
                Case "3.4", "3.4M"
                    Return 16
                Case "4.2", "4.2M", "4.3", "4.3M"
                    Return 17
                Case "5.1"
                    Return 18
                Case "NOT_DEFINED", "NOT DEFINED"
                    Return 1
                Case Else
                    Return -1
            End Select
        End Function


        ''' <summary>
        ''' Extends the first drive-sequence code table with literal entries 7 to 13; values outside
        ''' 0 to 13 fall back to "ES".
        ''' </summary>
        Public Shared Function DriveSequence2CodeShortDescription(
                                  ByVal value As Integer) As String 'String
            Select Case value
                Case 0
                    Return "ES"
                Case 1
                    Return "SP"
                Case 2
                    Return "SPFB"
                Case 3
                    Return "SM"
                Case 4
                    Return "SMFB"
                Case 5
                    Return "EP"
                Case 6
                    Return "EM"
                Case 7
                    Return "RECTLP"
                Case 8
                    Return "RECTLM"
                Case 9
                    Return "RECTTP"
                Case 10
                    Return "RECTTM"
                Case 11
                    Return "SP_2"
                Case 12
                    Return "SM_2"
                Case 13
                    Return "CR"
                Case Else
                    Return "ES"
            End Select
        End Function

        ''' <summary>
        ''' Pairs with DriveSequence2CodeShortDescription over the same keys 0 to 13 and the same
        ''' fallback; entries 7 to 10 reuse their short code unchanged as the description.
        ''' </summary>
        Public Shared Function DriveSequence2Description(
                                     ByVal value As Integer) As String 'String
            Select Case value
                Case 0
                    Return "Elastic Stage"
                Case 1
                    Return "Moment of the First Yielding in Point P1"
                Case 2
                    Return "The First Yielding in Point P1 far from B Point"
                Case 3
                    Return "Moment of the First Yielding in Point P2"
                Case 4
                    Return "The First Yielding in Point P2 far from B Point"
                Case 5
                    Return "Moment of the First Yielding in Point P1-P2"
                Case 6
                    Return "Moment of the First Yielding in Point P1-P2"
                Case 7
                    Return "RECTLP"
                Case 8
                    Return "RECTLM"
                Case 9
                    Return "RECTTP"
                Case 10
                    Return "RECTTM"
                Case 11
                    Return "SP_2 pos"
                Case 12
                    Return "SM_2 neg"
                Case 13
                    Return "Crack"
                Case Else
                    Return "Elastic Stage"
            End Select
        End Function

        ''' <summary>
        ''' Single labels map into the 0 to 13 range of the second table, e.g. "2.1" returns 13,
        ''' whose short code is "CR". The grouped "5.x" labels, "6.1" and "NEG_FIRST_FORCE_FLOW"
        ''' return 15, 16 and 17, which lie past that table's keys, so
        ''' DriveSequence2CodeShortDescription shows them as "ES".
        ''' </summary>
        Public Shared Function GetDriveSequence2Constant(
                                ByVal value As String) As Integer 'Integer
            Select Case value.Trim.ToUpper
                Case ""
                    Return 1
                Case "1.1"
                    Return 1
                Case "1.2"
                    Return 0
                Case "2.1"
                    Return 13
                Case "2.2"
                    Return 9
                Case "3.1"
                    Return 2
                Case "3.2"
                    Return 3
                Case "3.3"
                    Return 4
                Case "3.4"
                    Return 5
                Case "4.2"
                    Return 6
                Case "4.3"
                    Return 7
                Case "4.4"
                    Return 8
                ' Each plain label and its M-suffixed form give the same 15, so "5.1M" and "5.3"
                ' cannot be told apart afterwards.
                Case "5.1", "5.1M", "5.2", "5.2M", "5.3", "5.3M"
                    Return 15
                Case "6.1"
                    Return 16
                ' Matched after upper-casing, so the same spelling in lower case also returns 17.
                Case "NEG_FIRST_FORCE_FLOW"
                    Return 17
                Case "NOT_DEFINED", "NOT DEFINED"
                    Return 1
                Case Else
                    Return -1
            End Select
        End Function

    End Class
End Module
