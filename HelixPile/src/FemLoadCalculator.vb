' Maps an integer code to a short text label through one Select Case lookup in the shared
' GetASTMcode method, which keeps no state and needs no call order. Every code from 0 through 66
' has exactly one branch. Some branches return a literal label, the rest return whatever
' TextDecoder.Decode gives for that branch's number, and any other code falls through to "Not
' classified".
Partial Module EarthPressure
Partial Class SoilLayer2
    ''' <summary>
    ''' Overloads marks this as one of possibly several GetASTMcode signatures. Callers get a label
    ''' for any Integer, and no input throws inside this method itself.
    ''' </summary>
    Public Overloads Shared Function GetASTMcode(code As Integer) As String
        Select Case code
            Case 0
                Return "RE1"
            ' Offset cases are compile-time constants, so this branch matches code 62, and the one
            ' below matches 63. No offset value collides with a plain case: the offset cases fill
            ' 8, 23, 24, 29, 35 to 37, 39, 42, 50, 52, 55 to 57 and 59 and 62 to 65.
            Case 56 + 6
                Return "RE2"
            Case 1
                Return "CL"
            Case 57 + 6
                Return "SC"
            Case 3
                Return "AC1"
            Case 2 + 6
                Return "AC2"
            Case 29 + 6
                Return "RK"
            Case 5
                Return "CH1"
            Case 36 + 6
                Return "CH2"
            Case 23 + 6
                Return "VO"
            Case 30 + 6
                Return "RW1"
            Case 31 + 6
                Return "RW1.5"
            Case 44 + 6
                Return "RW2_AC"
            Case 46 + 6
                Return "RW2_CH"
            Case 33 + 6
                Return "RM1"
            Case 58 + 6
                Return "MS"
            Case 59 + 6
                Return "BC"
            Case 21
                Return "CL1"
            Case 49 + 6
                Return "SW"
            Case 50 + 6
                Return "SW2"
            Case 51 + 6
                Return "BW"
            Case 53 + 6
                Return "BW2"
            Case 7
                Return "SP"
            Case 18 + 6
                Return "GC2"
            Case 10
                Return "SM"
            Case 14
                Return "ML"
            ' Code 11 returns the same label as code 63, and codes 7 and 20 share "SP", so the
            ' label does not identify one unique code.
            Case 11
                Return "SC"
            Case 19
                Return "GC1"
            Case 4
                Return "DI"
            Case 12
                Return "RC"
            Case 20
                Return "SP"
            Case 17 + 6
                Return "GP2"
            Case 9
                Return "GC"
            Case 16
                Return "R1"""
            Case 53
                Return "R2"
            Case 54
                Return "R3"
            Case 2
                ' From here on, the label is produced at call time by TextDecoder.Decode with an
                ' empty first argument and a number specific to each case. The result is not a
                ' literal in this method.
                Return TextDecoder.Decode("", 58636)
            Case 6
                Return TextDecoder.Decode("", 60127)
            Case 13
                Return TextDecoder.Decode("", 63140)
            Case 15
                Return TextDecoder.Decode("", 60459)
            Case 17
                Return TextDecoder.Decode("", 57817)
            Case 18
                Return TextDecoder.Decode("", 59112)
            Case 22
                Return TextDecoder.Decode("", 60988)
            Case 25
                Return TextDecoder.Decode("", 58514)
            Case 26
                Return TextDecoder.Decode("", 63249)
            Case 27
                Return TextDecoder.Decode("", 58708)
            Case 28
                Return TextDecoder.Decode("", 58747)
            Case 30
                Return TextDecoder.Decode("", 58897)
            Case 31
                Return TextDecoder.Decode("", 63176)
            Case 32
                Return TextDecoder.Decode("", 57671)
            Case 33
                Return TextDecoder.Decode("", 61819)
            Case 34
                Return TextDecoder.Decode("", 62732)
            Case 38
                Return TextDecoder.Decode("", 58891)
            Case 40
                Return TextDecoder.Decode("", 60670)
            Case 41
                Return TextDecoder.Decode("", 58914)
            Case 43
                Return TextDecoder.Decode("", 58563)
            Case 44
                Return TextDecoder.Decode("", 61763)
            Case 45
                Return TextDecoder.Decode("", 62318)
            Case 46
                Return TextDecoder.Decode("", 58495)
            Case 47
                Return TextDecoder.Decode("", 57890)
            Case 48
                Return TextDecoder.Decode("", 57592)
            Case 49
                Return TextDecoder.Decode("", 58359)
            Case 51
                Return TextDecoder.Decode("", 63394)
            Case 58
                Return TextDecoder.Decode("", 58547)
            Case 60
                Return TextDecoder.Decode("", 62300)
            Case 61
                Return TextDecoder.Decode("", 60805)
            Case 66
                Return TextDecoder.Decode("", 63089)
            ' Because 0 through 66 are all covered above, only negative codes or codes above 66
            ' reach this default.
            Case Else
                Return "Not classified"
        End Select

    End Function
End Class
End Module
