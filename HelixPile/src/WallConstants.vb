''' <summary>
''' Holds a table of integer constants whose values equal the numbers in their names, plus shared
''' helpers that relate small choice numbers to codes read through BinaryResources.GetInt.
''' ReturnWallChoice maps a choice from -1 to 9 to a code fetched by a fixed resource index, with
''' one fallback index for every other choice. The two ReturnWallNumberIndex overloads turn a code
''' back into an offset by subtracting the code fetched for choice 0. HasWallChoice reports whether
''' a list holds any integer between the codes for choices -1 and 9. The helpers keep no state;
''' every bound is re-read from BinaryResources.GetInt on each use.
''' </summary>
Module WallConstants
    ''' <summary>
    ''' Exposes its constants as Public Const members, so callers reference them as WallCodes.CodeN
    ''' without an instance, and the shared functions below need no instance either.
    ''' </summary>
    Public Class WallCodes

        ''' <summary>
        ''' Each constant's value is exactly the number spelled in its name, with "Neg" marking a
        ''' negative value. Code that compares against these names depends on that match, so
        ''' changing a value without renaming it would make the name misleading at every call site.
        ''' </summary>
        Public Const CodeNeg1000 As Integer = -1000
        Public Const CodeNeg999 As Integer = -999
        Public Const CodeNeg1 As Integer = -1
        Public Const CodeNeg100 As Integer = -100
        Public Const CodeNeg99 As Integer = -99
        Public Const CodeNeg98 As Integer = -98
        Public Const CodeNeg56 As Integer = -56
        Public Const CodeNeg55 As Integer = -55
        Public Const CodeNeg54 As Integer = -54
        Public Const CodeNeg53 As Integer = -53
        Public Const CodeNeg52 As Integer = -52
        Public Const CodeNeg51 As Integer = -51
        Public Const CodeNeg50 As Integer = -50
        Public Const CodeNeg11 As Integer = -11
        Public Const CodeNeg10 As Integer = -10
        Public Const CodeNeg9 As Integer = -9
        Public Const Code0 As Integer = 0
        Public Const Code1 As Integer = 1
        Public Const Code2 As Integer = 2
        Public Const Code3 As Integer = 3
        Public Const Code4 As Integer = 4
        Public Const Code5 As Integer = 5
        Public Const Code6 As Integer = 6
        Public Const Code9 As Integer = 9
        Public Const Code10 As Integer = 10
        Public Const Code11 As Integer = 11
        Public Const Code12 As Integer = 12
        Public Const Code13 As Integer = 13
        Public Const Code20 As Integer = 20
        Public Const Code21 As Integer = 21
        Public Const Code22 As Integer = 22
        Public Const Code23 As Integer = 23
        Public Const Code24 As Integer = 24
        Public Const Code30 As Integer = 30
        Public Const Code31 As Integer = 31
        Public Const Code32 As Integer = 32
        Public Const Code33 As Integer = 33
        Public Const Code95 As Integer = 95
        Public Const Code96 As Integer = 96
        Public Const Code97 As Integer = 97
        Public Const Code98 As Integer = 98
        Public Const Code99 As Integer = 99
        Public Const Code100 As Integer = 100
        Public Const Code101 As Integer = 101
        Public Const Code102 As Integer = 102
        Public Const Code103 As Integer = 103
        Public Const Code104 As Integer = 104
        Public Const Code106 As Integer = 106
        Public Const Code107 As Integer = 107
        Public Const Code108 As Integer = 108
        Public Const Code110 As Integer = 110
        Public Const Code111 As Integer = 111
        Public Const Code112 As Integer = 112
        Public Const Code113 As Integer = 113
        Public Const Code120 As Integer = 120
        Public Const Code121 As Integer = 121
        Public Const Code122 As Integer = 122
        Public Const Code123 As Integer = 123
        Public Const Code124 As Integer = 124
        Public Const Code125 As Integer = 125
        Public Const Code126 As Integer = 126
        Public Const Code127 As Integer = 127
        Public Const Code128 As Integer = 128
        Public Const Code129 As Integer = 129
        Public Const Code130 As Integer = 130
        Public Const Code131 As Integer = 131
        Public Const Code132 As Integer = 132
        Public Const Code133 As Integer = 133
        Public Const Code134 As Integer = 134
        Public Const Code150 As Integer = 150
        Public Const Code151 As Integer = 151
        Public Const Code152 As Integer = 152
        Public Const Code153 As Integer = 153
        Public Const Code200 As Integer = 200
        Public Const Code201 As Integer = 201
        Public Const Code202 As Integer = 202
        Public Const Code203 As Integer = 203
        Public Const Code204 As Integer = 204
        Public Const Code205 As Integer = 205
        Public Const Code206 As Integer = 206
        Public Const Code207 As Integer = 207
        Public Const Code208 As Integer = 208
        Public Const Code209 As Integer = 209
        Public Const Code210 As Integer = 210
        Public Const Code211 As Integer = 211
        Public Const Code212 As Integer = 212
        Public Const Code213 As Integer = 213
        Public Const Code214 As Integer = 214
        Public Const Code215 As Integer = 215
        Public Const Code216 As Integer = 216
        Public Const Code217 As Integer = 217
        Public Const Code218 As Integer = 218
        Public Const Code219 As Integer = 219
        Public Const Code220 As Integer = 220
        Public Const Code221 As Integer = 221
        Public Const Code222 As Integer = 222
        Public Const Code223 As Integer = 223
        Public Const Code224 As Integer = 224
        ''' <summary>
        ''' The declarations are not kept in numeric order; Code247 sits here and Code246 a few
        ''' lines below, so search by name rather than by position when looking for a value.
        ''' </summary>
        Public Const Code247 As Integer = 247
        Public Const Code225 As Integer = 225
        Public Const Code226 As Integer = 226
        Public Const Code227 As Integer = 227
        Public Const Code228 As Integer = 228
        Public Const Code246 As Integer = 246
        Public Const Code229 As Integer = 229
        Public Const Code230 As Integer = 230
        Public Const Code231 As Integer = 231
        Public Const Code232 As Integer = 232
        Public Const Code233 As Integer = 233
        Public Const Code234 As Integer = 234
        Public Const Code235 As Integer = 235
        Public Const Code236 As Integer = 236
        Public Const Code237 As Integer = 237
        Public Const Code238 As Integer = 238
        Public Const Code239 As Integer = 239
        Public Const Code240 As Integer = 240
        Public Const Code241 As Integer = 241
        Public Const Code242 As Integer = 242
        Public Const Code243 As Integer = 243
        Public Const Code244 As Integer = 244
        Public Const Code245 As Integer = 245
        Public Const Code248 As Integer = 248
        Public Const Code300 As Integer = 300
        Public Const Code301 As Integer = 301
        Public Const Code302 As Integer = 302
        Public Const Code303 As Integer = 303
        Public Const Code400 As Integer = 400
        Public Const Code500 As Integer = 500
        Public Const Code501 As Integer = 501
        Public Const Code502 As Integer = 502
        Public Const Code503 As Integer = 503
        Public Const Code504 As Integer = 504
        Public Const Code505 As Integer = 505
        Public Const Code599 As Integer = 599
        Public Const Code600 As Integer = 600
        Public Const Code601 As Integer = 601
        Public Const Code602 As Integer = 602
        Public Const Code888 As Integer = 888
        Public Const Code899 As Integer = 899
        Public Const Code900 As Integer = 900
        Public Const Code901 As Integer = 901
        Public Const Code902 As Integer = 902
        Public Const Code903 As Integer = 903
        Public Const Code1000 As Integer = 1000
        Public Const Code1001 As Integer = 1001
        Public Const Code1002 As Integer = 1002
        Public Const Code1003 As Integer = 1003
        Public Const Code1004 As Integer = 1004
        Public Const Code1005 As Integer = 1005
        Public Const Code1006 As Integer = 1006
        Public Const Code1007 As Integer = 1007
        Public Const Code1008 As Integer = 1008
        Public Const Code1009 As Integer = 1009
        Public Const Code1010 As Integer = 1010
        Public Const Code1011 As Integer = 1011
        Public Const Code1012 As Integer = 1012
        Public Const Code1013 As Integer = 1013
        Public Const Code2000 As Integer = 2000
        Public Const Code2001 As Integer = 2001
        Public Const Code2002 As Integer = 2002
        Public Const Code2003 As Integer = 2003
        Public Const Code2004 As Integer = 2004
        Public Const Code2005 As Integer = 2005
        Public Const Code2006 As Integer = 2006
        Public Const Code2007 As Integer = 2007
        Public Const Code2008 As Integer = 2008
        ''' <summary>
        ''' Code3033 is declared here, out of sequence, and Code3033Alias further down holds the
        ''' same 3033, so both names compare equal to each other.
        ''' </summary>
        Public Const Code3033 As Integer = 3033
        Public Const Code1060 As Integer = 1060
        Public Const Code1061 As Integer = 1061
        Public Const Code1062 As Integer = 1062
        Public Const Code1063 As Integer = 1063
        Public Const Code1070 As Integer = 1070
        Public Const Code1075 As Integer = 1075
        Public Const Code1078 As Integer = 1078
        Public Const Code1079 As Integer = 1079
        Public Const Code1080 As Integer = 1080
        Public Const Code1081 As Integer = 1081
        Public Const Code1082 As Integer = 1082
        Public Const Code1083 As Integer = 1083
        Public Const Code1100 As Integer = 1100
        Public Const Code1101 As Integer = 1101
        Public Const Code1102 As Integer = 1102
        Public Const Code1103 As Integer = 1103
        Public Const Code1104 As Integer = 1104
        Public Const Code1504 As Integer = 1504
        Public Const Code1505 As Integer = 1505
        Public Const Code1998 As Integer = 1998
        Public Const Code1999 As Integer = 1999
        ''' <summary>
        ''' The Alias constants from Code2000Alias to Code2006Alias repeat the values of Code2000 to
        ''' Code2006 exactly, so a Select Case over both sets would see each value twice and only
        ''' the first matching branch would run.
        ''' </summary>
        Public Const Code2000Alias As Integer = 2000
        Public Const Code2001Alias As Integer = 2001
        Public Const Code2002Alias As Integer = 2002
        Public Const Code2003Alias As Integer = 2003
        Public Const Code2004Alias As Integer = 2004
        Public Const Code2005Alias As Integer = 2005
        Public Const Code2006Alias As Integer = 2006
        Public Const Code2009 As Integer = 2009
        Public Const Code2010 As Integer = 2010
        Public Const Code2011 As Integer = 2011
        Public Const Code2012 As Integer = 2012
        Public Const Code2013 As Integer = 2013
        Public Const Code2020 As Integer = 2020
        Public Const Code2021 As Integer = 2021
        Public Const Code2022 As Integer = 2022
        Public Const Code2023 As Integer = 2023
        Public Const Code2024 As Integer = 2024
        Public Const Code2025 As Integer = 2025
        Public Const Code2050 As Integer = 2050
        Public Const Code2051 As Integer = 2051
        Public Const Code2052 As Integer = 2052
        Public Const Code2053 As Integer = 2053
        Public Const Code2054 As Integer = 2054
        Public Const Code2055 As Integer = 2055
        Public Const Code2100 As Integer = 2100
        Public Const Code2101 As Integer = 2101
        Public Const Code2102 As Integer = 2102
        Public Const Code2103 As Integer = 2103
        Public Const Code2999 As Integer = 2999
        Public Const Code3000 As Integer = 3000
        Public Const Code3001 As Integer = 3001
        Public Const Code3002 As Integer = 3002
        Public Const Code3003 As Integer = 3003
        Public Const Code3004 As Integer = 3004
        Public Const Code3005 As Integer = 3005
        Public Const Code3006 As Integer = 3006
        Public Const Code3007 As Integer = 3007
        Public Const Code3008 As Integer = 3008
        Public Const Code3009 As Integer = 3009
        Public Const Code3010 As Integer = 3010
        Public Const Code3011 As Integer = 3011
        Public Const Code3012 As Integer = 3012
        Public Const Code3013 As Integer = 3013
        Public Const Code3014 As Integer = 3014
        Public Const Code3015 As Integer = 3015
        Public Const Code3016 As Integer = 3016
        Public Const Code3017 As Integer = 3017
        Public Const Code3018 As Integer = 3018
        Public Const Code3019 As Integer = 3019
        Public Const Code3020 As Integer = 3020
        Public Const Code3021 As Integer = 3021
        Public Const Code3022 As Integer = 3022
        Public Const Code3023 As Integer = 3023
        Public Const Code3024 As Integer = 3024
        Public Const Code3025 As Integer = 3025
        Public Const Code3026 As Integer = 3026
        Public Const Code3027 As Integer = 3027
        Public Const Code3028 As Integer = 3028
        Public Const Code3029 As Integer = 3029
        Public Const Code3030 As Integer = 3030
        Public Const Code3031 As Integer = 3031
        Public Const Code3032 As Integer = 3032
        ''' <summary>
        ''' Same value as Code3033 declared earlier; the two names are interchangeable in any
        ''' comparison.
        ''' </summary>
        Public Const Code3033Alias As Integer = 3033
        Public Const Code3034 As Integer = 3034
        Public Const Code5000 As Integer = 5000
        Public Const Code5001 As Integer = 5001
        Public Const Code5002 As Integer = 5002
        Public Const Code5003 As Integer = 5003
        Public Const Code5004 As Integer = 5004
        Public Const Code5005 As Integer = 5005
        Public Const Code5006 As Integer = 5006
        Public Const Code5007 As Integer = 5007
        Public Const Code5008 As Integer = 5008
        Public Const Code5009 As Integer = 5009
        Public Const Code5010 As Integer = 5010
        Public Const Code5011 As Integer = 5011
        Public Const Code5012 As Integer = 5012
        Public Const Code5013 As Integer = 5013
        Public Const Code5014 As Integer = 5014
        Public Const Code5015 As Integer = 5015
        Public Const Code5016 As Integer = 5016
        Public Const Code5017 As Integer = 5017
        Public Const Code5018 As Integer = 5018
        Public Const Code5019 As Integer = 5019
        Public Const Code5020 As Integer = 5020
        Public Const Code5021 As Integer = 5021
        Public Const Code5022 As Integer = 5022
        Public Const Code5023 As Integer = 5023
        Public Const Code5024 As Integer = 5024


        ''' <summary>
        ''' Translates a choice number into a code by reading BinaryResources.GetInt at a fixed
        ''' index for each choice. Choice is passed ByRef but is only read, so the caller's variable
        ''' is never changed. The code returned for 0 is the base that ReturnWallNumberIndex
        ''' subtracts, and the codes for -1 and 9 are the bounds used by ReturnWallNumberIndex and
        ''' HasWallChoice, so those three indexes must stay in step with the helpers below.
        ''' </summary>
        Public Shared Function ReturnWallChoice(ByRef Choice As Integer) As Integer
            Dim Result As Integer
            ' Eleven explicit cases cover every choice from -1 through 9; there is no gap, so only
            ' values outside that span reach Case Else.
            Select Case Choice
                Case -1
                    Result = BinaryResources.GetInt(586)
                Case 0
                    Result = BinaryResources.GetInt(377)
                Case 1
                    Result = BinaryResources.GetInt(829)
                Case 2
                    Result = BinaryResources.GetInt(424)
                Case 3
                    Result = BinaryResources.GetInt(882)
                Case 4
                    Result = BinaryResources.GetInt(893)
                Case 5
                    ' Here and for choice 8 the resource index is written as a constant rather
                    ' than a literal; Code1083 is 1083 and Code900 is 900, so editing either
                    ' constant silently changes which resource entry this choice reads.
                    Result = BinaryResources.GetInt(Code1083)
                Case 6
                    Result = BinaryResources.GetInt(446)
                Case 7
                    Result = BinaryResources.GetInt(1582)
                Case 8
                    Result = BinaryResources.GetInt(Code900)
                Case 9
                    Result = BinaryResources.GetInt(1516)
                ' Any choice below -1 or above 9 shares this fallback index, which is also the
                ' value ReturnWallNumberIndex returns when it finds no code in range, so an
                ' invalid choice and a failed lookup produce the same result.
                Case Else
                    Result = BinaryResources.GetInt(176)
            End Select
            Return Result
        End Function

        ''' <summary>
        ''' Scans the list from index 0 and returns the offset of the first entry lying between the
        ''' codes for choices -1 and 9, inclusive; later matching entries are ignored. An empty list
        ''' skips the loop and returns the fallback, and a list that is Nothing throws when Count is
        ''' read.
        ''' </summary>
        Public Shared Function ReturnWallNumberIndex(ByRef Codes As List(Of Integer)) As Integer
            For i = 0 To Codes.Count - 1
                ' The two "= False" tests together mean lower bound <= code <= upper bound. VB's
                ' And does not short-circuit, so both BinaryResources.GetInt calls run on every
                ' iteration whether or not the first test already failed.
                If (Codes(i) < BinaryResources.GetInt(586)) = False And (Codes(i) > BinaryResources.GetInt(1516)) = False Then
                    ' The offset is measured from the code for choice 0, so an entry equal to
                    ' ReturnWallChoice(0) yields 0. An entry equal to the code for choice -1
                    ' yields that code minus the choice-0 code, which is whatever those two
                    ' resource values differ by.
                    Return Codes(i) - BinaryResources.GetInt(377)
                End If
            Next
            ' Reached when no entry is in range, and also when the lower bound read from resources
            ' is greater than the upper bound, since then no value can satisfy both tests.
            Return BinaryResources.GetInt(176)
        End Function

        ''' <summary>
        ''' Applies the same subtraction as the list overload but with no range check, so any code
        ''' is converted, including ones that ReturnWallChoice could never have produced; a code
        ''' equal to ReturnWallChoice(0) still gives 0.
        ''' </summary>
        Public Shared Function ReturnWallNumberIndex(ByRef Code As Integer) As Integer
            Return Code - BinaryResources.GetInt(377)
        End Function

        ''' <summary>
        ''' Returns True as soon as the list contains any integer from the code for choice -1 up to
        ''' the code for choice 9. It does this by walking that integer range and calling Contains
        ''' for each value, so the cost grows with the width of the range times the length of the
        ''' list.
        ''' </summary>
        Public Shared Function HasWallChoice(ByRef Codes As List(Of Integer)) As Boolean
            Dim Found As Boolean
            Dim Code = BinaryResources.GetInt(586)
            ' The loop tests its condition at the bottom, so the lower bound is always checked
            ' once, even when the upper bound read from resources is below it; in that case the
            ' result depends on that single value alone.
            Do
                ' Stops at the first hit; Found keeps its default False when the range is
                ' exhausted without a match.
                If Codes.Contains(Code) Then
                    Found = True
                    Exit Do
                End If
                ' Steps one integer at a time, so every whole number in the range is tried. The
                ' upper bound is re-read from BinaryResources.GetInt on each pass of the loop test
                ' below.
                Code = Code + 1
            Loop While Code <= BinaryResources.GetInt(1516)
            ' For a lower bound no greater than the upper bound, this agrees with whether the list
            ' overload of ReturnWallNumberIndex would find an entry in range.
            Return Found
        End Function

    End Class

End Module
