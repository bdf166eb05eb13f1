Partial Friend Module CountryLookup
    Partial Public Class ProjectModel
        Public Shared Function CountryCode(ByVal index As Integer) As String
            Dim result As String
            Select Case index
                Case 0
                    result = TextDecoder.Decode("", 60037)
                Case 1
                    result = TextDecoder.Decode("", 58800)
                Case 2
                    result = TextDecoder.Decode("", 62864)
                Case 3
                    result = TextDecoder.Decode("", 57743)
                Case 4
                    result = TextDecoder.Decode("", 62652)
                Case 5
                    result = TextDecoder.Decode("", 58239)
                Case 6
                    result = TextDecoder.Decode("", 62448)
                Case 7
                    result = TextDecoder.Decode("", 60436)
                Case 8
                    result = TextDecoder.Decode("", 62952)
                Case 9
                    result = TextDecoder.Decode("", 60106)
                Case 10
                    result = TextDecoder.Decode("", 58268)
                Case 11
                    result = TextDecoder.Decode("", 59228)
                Case 12
                    result = TextDecoder.Decode("", 57618)
                Case 13
                    result = TextDecoder.Decode("", 62462)
                Case 14
                    result = TextDecoder.Decode("", 59416)
                Case 15
                    result = TextDecoder.Decode("", 59544)
                Case 16
                    result = TextDecoder.Decode("", 60200)
                Case 17
                    result = TextDecoder.Decode("", 62548)
                Case 18
                    result = TextDecoder.Decode("", 58313)
                Case 19
                    result = TextDecoder.Decode("", 57503)
                Case 20
                    result = TextDecoder.Decode("", 61288)
                Case 21
                    result = TextDecoder.Decode("", 57608)
                Case 22
                    result = TextDecoder.Decode("", 63563)
                Case 23
                    result = TextDecoder.Decode("", 62606)
                Case 24
                    result = TextDecoder.Decode("", 63036)
                Case 25
                    result = TextDecoder.Decode("", 62464)
                Case 26
                    result = TextDecoder.Decode("", 61954)
                Case 27
                    result = TextDecoder.Decode("", 63279)
                Case 28
                    result = TextDecoder.Decode("", 59529)
                Case 29
                    result = TextDecoder.Decode("", 62482)
                Case 30
                    result = TextDecoder.Decode("", 63120)
                Case 31
                    result = TextDecoder.Decode("", 59817)
                Case 32
                    result = TextDecoder.Decode("", 60776)
                Case 33
                    result = TextDecoder.Decode("", 58642)
                Case 34
                    result = TextDecoder.Decode("", 62660)
                Case 35
                    result = TextDecoder.Decode("", 61813)
                Case 36
                    result = TextDecoder.Decode("", 58952)
                Case 37
                    result = TextDecoder.Decode("", 62482)
                Case 38
                    result = TextDecoder.Decode("", 60997)
                Case 39
                    result = TextDecoder.Decode("", 62712)
                Case 40
                    result = TextDecoder.Decode("", 63678)
                Case 41
                    result = TextDecoder.Decode("", 59571)
                Case 42
                    result = TextDecoder.Decode("", 60221)
                Case 43
                    result = TextDecoder.Decode("", 59686)
                Case 44
                    result = TextDecoder.Decode("", 58870)
                Case 45
                    result = TextDecoder.Decode("", 57673)
                Case 46
                    result = TextDecoder.Decode("", 63105)
                Case 47
                    result = TextDecoder.Decode("", 57620)
                Case 48
                    result = TextDecoder.Decode("", 60489)
                Case 49
                    result = TextDecoder.Decode("", 59472)
                Case 50
                    result = TextDecoder.Decode("", 62678)
                Case 51
                    result = TextDecoder.Decode("", 61177)
                Case 52
                    result = TextDecoder.Decode("", 62307)
                Case 53
                    result = TextDecoder.Decode("", 59519)
                Case 54
                    result = TextDecoder.Decode("", 60844)
                Case 55
                    result = TextDecoder.Decode("", 63178)
                Case 56
                    result = TextDecoder.Decode("", 63504)
                Case 57
                    result = TextDecoder.Decode("", 60277)
                Case 58
                    result = TextDecoder.Decode("", 62202)
                Case 59
                    result = TextDecoder.Decode("", 62354)
                Case 60
                    result = TextDecoder.Decode("", 60987)
                Case 61
                    result = TextDecoder.Decode("", 59536)
                Case 62
                    result = TextDecoder.Decode("", 62005)
                Case 63
                    result = TextDecoder.Decode("", 63166)
                Case 64
                    result = TextDecoder.Decode("", 62715)
                Case 65
                    result = TextDecoder.Decode("", 63652)
                Case 66
                    result = TextDecoder.Decode("", 60873)
                Case 67
                    result = TextDecoder.Decode("", 60318)
                Case 68
                    result = TextDecoder.Decode("", 60989)
                Case 69
                    result = TextDecoder.Decode("", 57377)
                Case 70
                    result = TextDecoder.Decode("", 60745)
                Case 71
                    result = TextDecoder.Decode("", 62694)
                Case 72
                    result = TextDecoder.Decode("", 59167)
                Case 73
                    result = TextDecoder.Decode("", 58767)
                Case 74
                    result = TextDecoder.Decode("", 58316)
                Case 75
                    result = TextDecoder.Decode("", 57387)
                Case 76
                    result = TextDecoder.Decode("", 60533)
                Case 77
                    result = TextDecoder.Decode("", 57905)
                Case 78
                    result = TextDecoder.Decode("", 57527)
                Case 79
                    result = TextDecoder.Decode("", 61977)
                Case 80
                    result = TextDecoder.Decode("", 61721)
                Case 81
                    result = TextDecoder.Decode("", 62783)
                Case 82
                    result = TextDecoder.Decode("", 60790)
                Case 83
                    result = TextDecoder.Decode("", 58568)
                Case 84
                    result = TextDecoder.Decode("", 59873)
                Case 85
                    result = TextDecoder.Decode("", 61679)
                Case 86
                    result = TextDecoder.Decode("", 60466)
                Case 87
                    result = TextDecoder.Decode("", 58679)
                Case 88
                    result = TextDecoder.Decode("", 59909)
                Case 89
                    result = TextDecoder.Decode("", 58114)
                Case 90
                    result = TextDecoder.Decode("", 57364)
                Case 91
                    result = TextDecoder.Decode("", 58381)
                Case 92
                    result = TextDecoder.Decode("", 57957)
                Case 93
                    result = TextDecoder.Decode("", 57703)
                Case 94
                    result = TextDecoder.Decode("", 58553)
                Case 95
                    result = TextDecoder.Decode("", 62637)
                Case 96
                    result = TextDecoder.Decode("", 58921)
                Case 97
                    result = TextDecoder.Decode("", 61851)
                Case 98
                    result = TextDecoder.Decode("", 62713)
                Case 99
                    result = TextDecoder.Decode("", 57690)
                Case 100
                    result = TextDecoder.Decode("", 62287)
                Case 101
                    result = TextDecoder.Decode("", 59132)
                Case 102
                    result = TextDecoder.Decode("", 59339)
                Case 103
                    result = TextDecoder.Decode("", 62460)
                Case 104
                    result = TextDecoder.Decode("", 58628)
                Case 105
                    result = TextDecoder.Decode("", 61039)
                Case 106
                    result = TextDecoder.Decode("", 61293)
                Case 107
                    result = TextDecoder.Decode("", 62295)
                Case 108
                    result = TextDecoder.Decode("", 60623)
                Case 109
                    result = TextDecoder.Decode("", 63462)
                Case 110
                    result = TextDecoder.Decode("", 63511)
                Case 111
                    result = TextDecoder.Decode("", 61320)
                Case 112
                    result = TextDecoder.Decode("", 58611)
                Case 113
                    result = TextDecoder.Decode("", 63095)
                Case 114
                    result = TextDecoder.Decode("", 62891)
                Case 115
                    result = TextDecoder.Decode("", 59270)
                Case 116
                    result = TextDecoder.Decode("", 58737)
                Case 117
                    result = TextDecoder.Decode("", 59495)
                Case 118
                    result = TextDecoder.Decode("", 61766)
                Case 119
                    result = TextDecoder.Decode("", 63217)
                Case 120
                    result = TextDecoder.Decode("", 57796)
                Case 121
                    result = TextDecoder.Decode("", 63211)
                Case 122
                    result = TextDecoder.Decode("", 58460)
                Case 123
                    result = TextDecoder.Decode("", 61355)
                Case 124
                    result = TextDecoder.Decode("", 62158)
                Case 125
                    result = TextDecoder.Decode("", 61662)
                Case 126
                    result = TextDecoder.Decode("", 62036)
                Case 127
                    result = TextDecoder.Decode("", 58055)
                Case 128
                    result = TextDecoder.Decode("", 61987)
                Case 129
                    result = TextDecoder.Decode("", 60064)
                Case 130
                    result = TextDecoder.Decode("", 62149)
                Case 131
                    result = TextDecoder.Decode("", 57917)
                Case 132
                    result = TextDecoder.Decode("", 58177)
                Case 133
                    result = TextDecoder.Decode("", 61698)
                Case 134
                    result = TextDecoder.Decode("", 62063)
                Case 135
                    result = TextDecoder.Decode("", 60558)
                Case 136
                    result = TextDecoder.Decode("", 59048)
                Case 137
                    result = TextDecoder.Decode("", 61665)
                Case 138
                    result = TextDecoder.Decode("", 57867)
                Case 139
                    result = TextDecoder.Decode("", 57920)
                Case 140
                    result = TextDecoder.Decode("", 62316)
                Case 141
                    result = TextDecoder.Decode("", 60712)
                Case 142
                    result = TextDecoder.Decode("", 57963)
                Case 143
                    result = TextDecoder.Decode("", 60558)
                Case 144
                    result = TextDecoder.Decode("", 60904)
                Case 145
                    result = TextDecoder.Decode("", 63651)
                Case 146
                    result = TextDecoder.Decode("", 63155)
                Case 147
                    result = TextDecoder.Decode("", 59523)
                Case 148
                    result = TextDecoder.Decode("", 59252)
                Case 149
                    result = TextDecoder.Decode("", 59968)
                Case 150
                    result = TextDecoder.Decode("", 58431)
                Case 151
                    result = TextDecoder.Decode("", 57480)
                Case 152
                    result = TextDecoder.Decode("", 63298)
                Case 153
                    result = TextDecoder.Decode("", 58110)
                Case 154
                    result = TextDecoder.Decode("", 61053)
                Case 155
                    result = TextDecoder.Decode("", 58840)
                Case 156
                    result = TextDecoder.Decode("", 61373)
                Case 157
                    result = TextDecoder.Decode("", 60669)
                Case 158
                    result = TextDecoder.Decode("", 58942)
                Case 159
                    result = TextDecoder.Decode("", 59462)
                Case 160
                    result = TextDecoder.Decode("", 57470)
                Case 161
                    result = TextDecoder.Decode("", 58910)
                Case 162
                    result = TextDecoder.Decode("", 59043)
                Case 163
                    result = TextDecoder.Decode("", 57819)
                Case 164
                    result = TextDecoder.Decode("", 62187)
                Case 165
                    result = TextDecoder.Decode("", 59199)
                Case 166
                    result = TextDecoder.Decode("", 59323)
                Case 167
                    result = TextDecoder.Decode("", 60799)
                Case 168
                    result = TextDecoder.Decode("", 59379)
                Case 169
                    result = TextDecoder.Decode("", 58444)
                Case 170
                    result = TextDecoder.Decode("", 60705)
                Case 171
                    result = TextDecoder.Decode("", 62944)
                Case 172
                    result = TextDecoder.Decode("", 60187)
                Case 173
                    result = TextDecoder.Decode("", 61758)
                Case 174
                    result = TextDecoder.Decode("", 58376)
                Case 175
                    result = TextDecoder.Decode("", 58202)
                Case 176
                    result = TextDecoder.Decode("", 59158)
                Case 177
                    result = TextDecoder.Decode("", 59967)
                Case 178
                    result = TextDecoder.Decode("", 60205)
                Case 179
                    result = TextDecoder.Decode("", 58305)
                Case 180
                    result = TextDecoder.Decode("", 58505)
                Case 181
                    result = TextDecoder.Decode("", 63194)
                Case 182
                    result = TextDecoder.Decode("", 58245)
                Case 183
                    result = TextDecoder.Decode("", 59846)
                Case 184
                    result = TextDecoder.Decode("", 62628)
                Case 185
                    result = TextDecoder.Decode("", 60904)
                Case 186
                    result = TextDecoder.Decode("", 62112)
                Case 187
                    result = TextDecoder.Decode("", 58283)
                Case 188
                    result = TextDecoder.Decode("", 57733)
                Case 189
                    result = TextDecoder.Decode("", 63675)
                Case 190
                    result = TextDecoder.Decode("", 58238)
                Case 191
                    result = TextDecoder.Decode("", 57819)
                Case 192
                    result = TextDecoder.Decode("", 61899)
                Case 193
                    result = TextDecoder.Decode("", 57808)
                Case 194
                    result = TextDecoder.Decode("", 59134)
                Case 195
                    result = TextDecoder.Decode("", 62647)
                Case 196
                    result = TextDecoder.Decode("", 63170)
                Case 197
                    result = TextDecoder.Decode("", 59555)
                Case 198
                    result = TextDecoder.Decode("", 57695)
                Case 199
                    result = TextDecoder.Decode("", 58704)
                Case 200
                    result = TextDecoder.Decode("", 63735)
                Case 201
                    result = TextDecoder.Decode("", 59461)
                Case 202
                    result = TextDecoder.Decode("", 62989)
                Case 203
                    result = TextDecoder.Decode("", 58618)
                Case 204
                    result = TextDecoder.Decode("", 63496)
                Case 205
                    result = TextDecoder.Decode("", 62239)
                Case 206
                    result = TextDecoder.Decode("", 59139)
                Case 207
                    result = TextDecoder.Decode("", 57509)
                Case 208
                    result = TextDecoder.Decode("", 61864)
                Case 209
                    result = TextDecoder.Decode("", 60891)
                Case 210
                    result = TextDecoder.Decode("", 57823)
                Case 211
                    result = TextDecoder.Decode("", 60351)
                Case 212
                    result = TextDecoder.Decode("", 62919)
                Case 213
                    result = TextDecoder.Decode("", 59907)
                Case 214
                    result = TextDecoder.Decode("", 63082)
                Case 215
                    result = TextDecoder.Decode("", 59642)
                Case 216
                    result = TextDecoder.Decode("", 60846)
                Case 217
                    result = TextDecoder.Decode("", 63089)
                Case 218
                    result = TextDecoder.Decode("", 61937)
                Case 219
                    result = TextDecoder.Decode("", 61251)
                Case 220
                    result = TextDecoder.Decode("", 61530)
                Case 221
                    result = TextDecoder.Decode("", 61363)
                Case 222
                    result = TextDecoder.Decode("", 61123)
                Case 223
                    result = TextDecoder.Decode("", 63419)
                Case 224
                    result = TextDecoder.Decode("", 62274)
                Case 225
                    result = TextDecoder.Decode("", 61014)
                Case 226
                    result = TextDecoder.Decode("", 60005)
                Case 227
                    result = TextDecoder.Decode("", 60061)
                Case 228
                    result = TextDecoder.Decode("", 63272)
                Case 229
                    result = TextDecoder.Decode("", 62411)
                Case 230
                    result = TextDecoder.Decode("", 62742)
                Case 231
                    result = TextDecoder.Decode("", 60739)
                Case 232
                    result = TextDecoder.Decode("", 60413)
                Case 233
                    result = TextDecoder.Decode("", 59223)
                Case 234
                    result = TextDecoder.Decode("", 58222)
                Case 235
                    result = TextDecoder.Decode("", 58127)
                Case 236
                    result = TextDecoder.Decode("", 62572)
                Case 237
                    result = TextDecoder.Decode("", 62512)
                Case 238
                    result = TextDecoder.Decode("", 59211)
                Case 239
                    result = TextDecoder.Decode("", 61474)
                Case 240
                    result = TextDecoder.Decode("", 63576)
                Case 241
                    result = TextDecoder.Decode("", 60868)
                Case 242
                    result = TextDecoder.Decode("", 60715)
                Case 243
                    result = TextDecoder.Decode("", 59587)
                Case 244
                    result = TextDecoder.Decode("", 62933)
                Case 245
                    result = TextDecoder.Decode("", 61608)
                Case 246
                    result = TextDecoder.Decode("", 62488)
                Case 247
                    result = TextDecoder.Decode("", 61408)
                Case 248
                    result = TextDecoder.Decode("", 62946)
                Case 249
                    result = TextDecoder.Decode("", 58165)
                Case Else
                    result = TextDecoder.Decode("", 59536)
            End Select
            Return result
        End Function
    End Class
End Module
