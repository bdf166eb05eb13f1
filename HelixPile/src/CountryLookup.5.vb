' Maps an integer code to a string by choosing one fixed pair, a string literal and an integer,
' for that code and returning what TextDecoder.Decode makes of the pair. The whole table lives in
' one shared function, CountryDescription, as a single Select Case covering codes 0 through 249,
' with a Case Else fallback for every other value. Nothing is stored between calls and no setup is
' needed, so each call is independent and performs exactly one Decode. The region, module and
' class only group and name the function; none of them holds any state.
#Region "Global Countries Enumeration"

Partial Module CountryLookup
    Partial Public Class ProjectModel
        ''' <summary>
        ''' Public and Shared, so it is called on the class itself, for example
        ''' ProjectModel.CountryDescription(5), with no instance. The parameter is an Integer passed
        ''' by value, so there is no null case and any value in the signed 32-bit range can arrive.
        ''' Every path ends in a Return of a Decode call, so the result is exactly Decode's output
        ''' for the chosen pair. This method adds no trimming, caching or validation of its own, and
        ''' any exception Decode raises passes straight to the caller.
        ''' </summary>
        Public Shared Function CountryDescription(ByVal countryCode As Integer) As String

            ' Labels run contiguously from 0 to 249 in ascending order with no gaps and no
            ' repeats, so each integer in that range reaches exactly one branch and all others
            ' fall to Case Else. Because the labels are distinct constants, the order of the Case
            ' blocks does not affect the result. If a duplicate label were ever added, Visual
            ' Basic would take the first matching Case and the later one would never run. Each
            ' branch returns at once, so no branch falls through into the next.
            Select Case countryCode
                ' Worked example: countryCode 0 matches here, so Decode receives this literal with
                ' 60615, and its result is returned unchanged. The literal and the number travel
                ' together. Editing either one alters what Decode is given for this code, so both
                ' must be treated as a single pair.
                Case 0
                    Return TextDecoder.Decode("تاجیکستان", 60615)
                Case 1
                    Return TextDecoder.Decode("آفریقای جنوبی", 57721)
                Case 2
                    Return TextDecoder.Decode("کوراسائو", 63297)
                ' The same literal reappears in Case 33, Case 113 and Case 164, each time with a
                ' different number (57781 here, then 61639, 57645 and 60884). The four codes
                ' therefore hand Decode four distinct pairs, and a shared literal alone does not
                ' make two codes interchangeable.
                Case 3
                    Return TextDecoder.Decode("اسپانیا", 57781)
                Case 4
                    Return TextDecoder.Decode("کانادا", 58871)
                ' Worked example: countryCode 5 skips labels 0 through 4, matches here and calls
                ' Decode with this literal and 61402. No other label in the table pairs that
                ' literal with that number.
                Case 5
                    Return TextDecoder.Decode("ایالات متحده آمریکا", 61402)
                Case 6
                    Return TextDecoder.Decode("روسیه", 61915)
                Case 7
                    Return TextDecoder.Decode("فرانسه", 61724)
                Case 8
                    Return TextDecoder.Decode("سنیگال", 58596)
                Case 9
                    Return TextDecoder.Decode("کویت", 58440)
                Case 10
                    Return TextDecoder.Decode("امارات متحده عربی", 59412)
                Case 11
                    Return TextDecoder.Decode("اوکراین", 62315)
                Case 12
                    Return TextDecoder.Decode("اسلونیا", 62295)
                Case 13
                    Return TextDecoder.Decode("تورکیه", 61032)
                Case 14
                    Return TextDecoder.Decode("ارمنستان", 61423)
                Case 15
                    Return TextDecoder.Decode("لتوانی", 63127)
                Case 16
                    Return TextDecoder.Decode("کاستاریکا", 58465)
                Case 17
                    Return TextDecoder.Decode("چیلی", 58240)
                Case 18
                    Return TextDecoder.Decode("استونی", 58880)
                Case 19
                    Return TextDecoder.Decode("سلوکیا", 59396)
                ' Case 20 repeats the literal of Case 0 and Case 121 but passes 61314 instead of
                ' 60615 or 62778, so the three codes remain separate entries in the table.
                Case 20
                    Return TextDecoder.Decode("تاجیکستان", 61314)
                Case 21
                    Return TextDecoder.Decode("اکواتور", 59534)
                Case 22
                    Return TextDecoder.Decode("بلژیم", 62676)
                Case 23
                    Return TextDecoder.Decode("آندورا", 57858)
                Case 24
                    Return TextDecoder.Decode("بلاروس", 59453)
                Case 25
                    Return TextDecoder.Decode("افغانستان", 61340)
                Case 26
                    Return TextDecoder.Decode("اتریش", 62265)
                Case 27
                    Return TextDecoder.Decode("آلبانی", 59322)
                Case 28
                    Return TextDecoder.Decode("آکادی", 59098)
                Case 29
                    Return TextDecoder.Decode("ازبکستان", 63487)
                Case 30
                    Return TextDecoder.Decode("آنگولا", 59936)
                Case 31
                    Return TextDecoder.Decode("آرژانتین", 60074)
                Case 32
                    Return TextDecoder.Decode("الجزایر", 61543)
                Case 33
                    Return TextDecoder.Decode("اسپانیا", 61639)
                Case 34
                    Return TextDecoder.Decode("اردن", 62260)
                Case 35
                    Return TextDecoder.Decode("ایران", 63387)
                Case 36
                    Return TextDecoder.Decode("اریپه", 58637)
                Case 37
                    Return TextDecoder.Decode("اسوانی", 59571)
                Case 38
                    Return TextDecoder.Decode("ارجنتاین", 63417)
                Case 39
                    Return TextDecoder.Decode("کنبرا", 59163)
                Case 40
                    Return TextDecoder.Decode("استونیا", 60752)
                Case 41
                    Return TextDecoder.Decode("استرالیا", 59495)
                Case 42
                    Return TextDecoder.Decode("الجزایر", 61866)
                Case 43
                    Return TextDecoder.Decode("آذربایجان", 62093)
                Case 44
                    Return TextDecoder.Decode("بنگلادش", 61218)
                Case 45
                    Return TextDecoder.Decode("بوگرا", 62520)
                Case 46
                    Return TextDecoder.Decode("جزایر کیمن", 58167)
                Case 47
                    Return TextDecoder.Decode("اکواتور", 62902)
                Case 48
                    Return TextDecoder.Decode("برزیل", 63007)
                Case 49
                    Return TextDecoder.Decode("بخارست", 59485)
                Case 50
                    Return TextDecoder.Decode("بنگلادش", 60771)
                Case 51
                    Return TextDecoder.Decode("برونئ", 59481)
                Case 52
                    Return TextDecoder.Decode("بیروت", 62481)
                Case 53
                    Return TextDecoder.Decode("بنین", 63367)
                Case 54
                    Return TextDecoder.Decode("بوگندسکی", 62965)
                Case 55
                    Return TextDecoder.Decode("فنلاند", 61357)
                Case 56
                    Return TextDecoder.Decode("فیلیپین", 57588)
                Case 57
                    Return TextDecoder.Decode("فلسطین", 57457)
                ' Case 58 shares its literal with Cases 7, 66 and 156. Their numbers are 61724,
                ' 60895, 62239 and 57631, so countryCode 58 yields Decode of this literal with
                ' 60895 and none of the other three pairs.
                Case 58
                    Return TextDecoder.Decode("فرانسه", 60895)
                Case 59
                    Return TextDecoder.Decode("قزاقستان", 63245)
                Case 60
                    Return TextDecoder.Decode("قطر", 61805)
                Case 61
                    Return TextDecoder.Decode("قبرس", 60370)
                Case 62
                    Return TextDecoder.Decode("آلمان", 58704)
                Case 63
                    Return TextDecoder.Decode("القاهره", 57901)
                Case 64
                    Return TextDecoder.Decode("فنلاند", 60736)
                Case 65
                    Return TextDecoder.Decode("لوکزامبورگ", 59348)
                Case 66
                    Return TextDecoder.Decode("فرانسه", 62239)
                Case 67
                    Return TextDecoder.Decode("فلسطین", 58683)
                Case 68
                    Return TextDecoder.Decode("کوبا", 60587)
                Case 69
                    Return TextDecoder.Decode("کائیانی", 59113)
                Case 70
                    Return TextDecoder.Decode("قرقیزستان", 59494)
                Case 71
                    Return TextDecoder.Decode("گویانا", 61882)
                Case 72
                    Return TextDecoder.Decode("گیانا", 60582)
                Case 73
                    Return TextDecoder.Decode("گامبیا", 58635)
                Case 74
                    Return TextDecoder.Decode("غنا", 60002)
                Case 75
                    Return TextDecoder.Decode("گرجستان", 60061)
                Case 76
                    Return TextDecoder.Decode("گوتهت", 62721)
                Case 77
                    Return TextDecoder.Decode("سامو", 60578)
                Case 78
                    Return TextDecoder.Decode("گینه", 60953)
                Case 79
                    Return TextDecoder.Decode("غیوانا", 62393)
                Case 80
                    Return TextDecoder.Decode("گواتمالا", 61575)
                Case 81
                    Return TextDecoder.Decode("لتونی", 59664)
                Case 82
                    Return TextDecoder.Decode("زامبیا", 58852)
                Case 83
                    Return TextDecoder.Decode("لیتوانی", 61761)
                Case 84
                    Return TextDecoder.Decode("لیبری", 61379)
                Case 85
                    Return TextDecoder.Decode("لوکسمبورگ", 61110)
                Case 86
                    Return TextDecoder.Decode("بلژیک", 62699)
                Case 87
                    Return TextDecoder.Decode("ماقادری", 61565)
                Case 88
                    Return TextDecoder.Decode("ماقادونی", 61114)
                Case 89
                    Return TextDecoder.Decode("مصر", 61370)
                Case 90
                    Return TextDecoder.Decode("میانمار", 57479)
                Case 91
                    Return TextDecoder.Decode("برزیل", 62825)
                Case 92
                    Return TextDecoder.Decode("کلمبیا", 59860)
                Case 93
                    Return TextDecoder.Decode("پاکستان", 63083)
                Case 94
                    Return TextDecoder.Decode("پاناما", 61760)
                Case 95
                    Return TextDecoder.Decode("پاپوا", 58120)
                Case 96
                    Return TextDecoder.Decode("پاراگوا", 60515)
                Case 97
                    Return TextDecoder.Decode("پرو", 59438)
                Case 98
                    Return TextDecoder.Decode("پاپوآ", 59309)
                Case 99
                    Return TextDecoder.Decode("فیلیپین", 58181)
                Case 100
                    Return TextDecoder.Decode("لهستان", 60656)
                Case 101
                    Return TextDecoder.Decode("پرتغال", 58315)
                Case 102
                    Return TextDecoder.Decode("کلمبیا", 61033)
                Case 103
                    Return TextDecoder.Decode("نیجریه", 59035)
                Case 104
                    Return TextDecoder.Decode("هند", 58737)
                Case 105
                    Return TextDecoder.Decode("هندوستان", 58599)
                Case 106
                    Return TextDecoder.Decode("تایلند", 58230)
                Case 107
                    Return TextDecoder.Decode("روسیه", 61673)
                Case 108
                    Return TextDecoder.Decode("تانزانیا", 58036)
                Case 109
                    Return TextDecoder.Decode("لهستان", 62505)
                Case 110
                    Return TextDecoder.Decode("آفریقا", 59756)
                ' Case 111 repeats the literal of Case 89, where the number is 61370 instead of
                ' 58775. Changing one of these entries does not change the other.
                Case 111
                    Return TextDecoder.Decode("مصر", 58775)
                Case 112
                    Return TextDecoder.Decode("نیجریه", 61246)
                Case 113
                    Return TextDecoder.Decode("اسپانیا", 57645)
                Case 114
                    Return TextDecoder.Decode("رومانی", 58694)
                Case 115
                    Return TextDecoder.Decode("روسیه", 58371)
                Case 116
                    Return TextDecoder.Decode("بیافریقا", 60812)
                Case 117
                    Return TextDecoder.Decode("تایلند", 62550)
                Case 118
                    Return TextDecoder.Decode("نیجریه", 58144)
                Case 119
                    Return TextDecoder.Decode("ازبکستان", 60649)
                Case 120
                    Return TextDecoder.Decode("ایران", 60027)
                Case 121
                    Return TextDecoder.Decode("تاجیکستان", 62778)
                Case 122
                    Return TextDecoder.Decode("ترکیه", 63056)
                Case 123
                    Return TextDecoder.Decode("تانزانیا", 63385)
                Case 124
                    Return TextDecoder.Decode("ترکمنستان", 63663)
                Case 125
                    Return TextDecoder.Decode("تایلند", 62917)
                Case 126
                    Return TextDecoder.Decode("ترکیه", 61700)
                Case 127
                    Return TextDecoder.Decode("اتیوپی", 62496)
                Case 128
                    Return TextDecoder.Decode("اتیوپیا", 57452)
                Case 129
                    Return TextDecoder.Decode("اتریش", 58023)
                Case 130
                    Return TextDecoder.Decode("ترکیه", 62987)
                Case 131
                    Return TextDecoder.Decode("وانتان", 63323)
                ' The number 61010 here also appears in Case 183, paired there with a different
                ' literal. Numbers are therefore not unique per entry either, and only the full
                ' pair identifies what Decode receives.
                Case 132
                    Return TextDecoder.Decode("ورواوتس", 61010)
                Case 133
                    Return TextDecoder.Decode("ونزوئلا", 58344)
                Case 134
                    Return TextDecoder.Decode("ویتنام", 61594)
                Case 135
                    Return TextDecoder.Decode("سوتنی", 62284)
                Case 136
                    Return TextDecoder.Decode("اسلواکی", 62565)
                Case 137
                    Return TextDecoder.Decode("اسلواکی", 63335)
                Case 138
                    Return TextDecoder.Decode("سنقال", 61064)
                Case 139
                    Return TextDecoder.Decode("سوئد", 62437)
                Case 140
                    Return TextDecoder.Decode("سوییتزرلند", 62166)
                Case 141
                    Return TextDecoder.Decode("سریلانکا", 62399)
                Case 142
                    Return TextDecoder.Decode("سراوان", 58111)
                Case 143
                    Return TextDecoder.Decode("سودان", 62687)
                Case 144
                    Return TextDecoder.Decode("صومالی", 59879)
                ' Cases 145 and 146 are adjacent codes with the same literal and different
                ' numbers, 57581 and 59425. The same adjacent pattern recurs at 136–137, 148–149,
                ' 151–152 and 174–175.
                Case 145
                    Return TextDecoder.Decode("شیلی", 57581)
                Case 146
                    Return TextDecoder.Decode("شیلی", 59425)
                Case 147
                    Return TextDecoder.Decode("ژاپن", 61562)
                Case 148
                    Return TextDecoder.Decode("جمصی", 61671)
                Case 149
                    Return TextDecoder.Decode("جمصی", 58593)
                Case 150
                    Return TextDecoder.Decode("سیام", 59381)
                Case 151
                    Return TextDecoder.Decode("چین", 61034)
                Case 152
                    Return TextDecoder.Decode("چین", 61848)
                Case 153
                    Return TextDecoder.Decode("عراق", 60452)
                Case 154
                    Return TextDecoder.Decode("عربستان سعودی", 63276)
                Case 155
                    Return TextDecoder.Decode("ژاپن", 61954)
                Case 156
                    Return TextDecoder.Decode("فرانسه", 57631)
                Case 157
                    Return TextDecoder.Decode("ژاپن", 61608)
                Case 158
                    Return TextDecoder.Decode("چلیبی", 60204)
                Case 159
                    Return TextDecoder.Decode("جمهوری چین", 60199)
                ' Case 160 and Case 163 carry the same literal, with 61068 here and 62123 there.
                ' As with the other repeats, the number is what separates the two calls.
                Case 160
                    Return TextDecoder.Decode("شوروی سوسیالیستی روسیه", 61068)
                Case 161
                    Return TextDecoder.Decode("کره ای شمالی", 59527)
                Case 162
                    Return TextDecoder.Decode("جاری کنسولینی", 63321)
                Case 163
                    Return TextDecoder.Decode("شوروی سوسیالیستی روسیه", 62123)
                Case 164
                    Return TextDecoder.Decode("اسپانیا", 60884)
                Case 165
                    Return TextDecoder.Decode("سوییتزرلند", 58647)
                Case 166
                    Return TextDecoder.Decode("سوریا", 61302)
                Case 167
                    Return TextDecoder.Decode("سوریا", 62119)
                Case 168
                    Return TextDecoder.Decode("جمهوری چین", 58345)
                Case 169
                    Return TextDecoder.Decode("ترکیه", 61109)
                Case 170
                    Return TextDecoder.Decode("ترکستانی", 63542)
                Case 171
                    Return TextDecoder.Decode("تونس", 62502)
                Case 172
                    Return TextDecoder.Decode("ترکمنستان", 63673)
                Case 173
                    Return TextDecoder.Decode("ترکمنستان", 61213)
                Case 174
                    Return TextDecoder.Decode("توگو", 60738)
                Case 175
                    Return TextDecoder.Decode("توگو", 58917)
                Case 176
                    Return TextDecoder.Decode("تای لیست", 58274)
                Case 177
                    Return TextDecoder.Decode("تانزانیا", 59552)
                Case 178
                    Return TextDecoder.Decode("اوگاندا", 59953)
                Case 179
                    Return TextDecoder.Decode("اوکراین", 59207)
                Case 180
                    Return TextDecoder.Decode("وانتان", 62975)
                Case 181
                    Return TextDecoder.Decode("واتیکان", 61386)
                Case 182
                    Return TextDecoder.Decode("ونزوئلا", 58989)
                ' Pairs 61010, the same number as Case 132, with the literal used by Case 95,
                ' whose number there is 58120. This shows that literals and numbers are reused
                ' independently of each other across entries.
                Case 183
                    Return TextDecoder.Decode("پاپوا", 61010)
                Case 184
                    Return TextDecoder.Decode("پاپوآ", 63418)
                Case 185
                    Return TextDecoder.Decode("وانتان", 63497)
                Case 186
                    Return TextDecoder.Decode("ونزوئلا", 62579)
                Case 187
                    Return TextDecoder.Decode("ویتنام", 60038)
                Case 188
                    Return TextDecoder.Decode("ویتنام", 61118)
                Case 189
                    Return TextDecoder.Decode("سوتنی", 62829)
                Case 190
                    Return TextDecoder.Decode("یمن", 58520)
                Case 191
                    Return TextDecoder.Decode("زیمبابوه", 63622)
                Case 192
                    Return TextDecoder.Decode("زاندویا", 58283)
                Case 193
                    Return TextDecoder.Decode("سوتنی", 59343)
                Case 194
                    Return TextDecoder.Decode("زنجبار", 58978)
                Case 195
                    Return TextDecoder.Decode("زنگانی", 61047)
                Case 196
                    Return TextDecoder.Decode("زیمبابوه", 61534)
                Case 197
                    Return TextDecoder.Decode("زیمبابوه", 59590)
                Case 198
                    Return TextDecoder.Decode("زامبیا", 58679)
                Case 199
                    Return TextDecoder.Decode("سوتنی", 61910)
                Case 200
                    Return TextDecoder.Decode("سیام", 58134)
                ' Cases 201 through 239, thirty-nine codes in all, pass one identical literal and
                ' differ only in the number, which is different for each of them. Any difference
                ' between their results can come only from that number.
                Case 201
                    Return TextDecoder.Decode("سلحا", 60066)
                Case 202
                    Return TextDecoder.Decode("سلحا", 62263)
                Case 203
                    Return TextDecoder.Decode("سلحا", 60062)
                Case 204
                    Return TextDecoder.Decode("سلحا", 60539)
                Case 205
                    Return TextDecoder.Decode("سلحا", 57465)
                Case 206
                    Return TextDecoder.Decode("سلحا", 62143)
                Case 207
                    Return TextDecoder.Decode("سلحا", 60660)
                Case 208
                    Return TextDecoder.Decode("سلحا", 62268)
                Case 209
                    Return TextDecoder.Decode("سلحا", 62427)
                Case 210
                    Return TextDecoder.Decode("سلحا", 62683)
                Case 211
                    Return TextDecoder.Decode("سلحا", 60608)
                Case 212
                    Return TextDecoder.Decode("سلحا", 59589)
                Case 213
                    Return TextDecoder.Decode("سلحا", 62928)
                Case 214
                    Return TextDecoder.Decode("سلحا", 60652)
                Case 215
                    Return TextDecoder.Decode("سلحا", 62800)
                Case 216
                    Return TextDecoder.Decode("سلحا", 61968)
                Case 217
                    Return TextDecoder.Decode("سلحا", 60358)
                Case 218
                    Return TextDecoder.Decode("سلحا", 58066)
                ' 57387 here is the smallest number anywhere in the table, and Case 220 just below
                ' holds the largest, 63729. Every number passed to Decode, including the
                ' fallback's, lies within that span.
                Case 219
                    Return TextDecoder.Decode("سلحا", 57387)
                Case 220
                    Return TextDecoder.Decode("سلحا", 63729)
                Case 221
                    Return TextDecoder.Decode("سلحا", 60640)
                Case 222
                    Return TextDecoder.Decode("سلحا", 59042)
                Case 223
                    Return TextDecoder.Decode("سلحا", 61897)
                Case 224
                    Return TextDecoder.Decode("سلحا", 59320)
                Case 225
                    Return TextDecoder.Decode("سلحا", 61715)
                Case 226
                    Return TextDecoder.Decode("سلحا", 61304)
                Case 227
                    Return TextDecoder.Decode("سلحا", 58874)
                Case 228
                    Return TextDecoder.Decode("سلحا", 57447)
                Case 229
                    Return TextDecoder.Decode("سلحا", 63450)
                Case 230
                    Return TextDecoder.Decode("سلحا", 59549)
                Case 231
                    Return TextDecoder.Decode("سلحا", 57651)
                Case 232
                    Return TextDecoder.Decode("سلحا", 59676)
                Case 233
                    Return TextDecoder.Decode("سلحا", 58369)
                Case 234
                    Return TextDecoder.Decode("سلحا", 58750)
                Case 235
                    Return TextDecoder.Decode("سلحا", 61739)
                Case 236
                    Return TextDecoder.Decode("سلحا", 63039)
                Case 237
                    Return TextDecoder.Decode("سلحا", 58850)
                Case 238
                    Return TextDecoder.Decode("سلحا", 62207)
                Case 239
                    Return TextDecoder.Decode("سلحا", 63662)
                ' After the run of identical literals, Case 240 returns to a distinct literal that
                ' it shares with Cases 106, 117 and 125. Their numbers are 58230, 62550 and 62917,
                ' while this case uses 61071.
                Case 240
                    Return TextDecoder.Decode("تایلند", 61071)
                Case 241
                    Return TextDecoder.Decode("دانمارک", 57869)
                ' Cases 242 and 244 through 249 use one literal with seven different numbers. Case
                ' 243, between them, uses another literal that it shares with Cases 35 and 120,
                ' whose numbers there are 63387 and 60027.
                Case 242
                    Return TextDecoder.Decode("خارجی", 59357)
                Case 243
                    Return TextDecoder.Decode("ایران", 57817)
                Case 244
                    Return TextDecoder.Decode("خارجی", 63569)
                Case 245
                    Return TextDecoder.Decode("خارجی", 58116)
                Case 246
                    Return TextDecoder.Decode("خارجی", 57838)
                Case 247
                    Return TextDecoder.Decode("خارجی", 60296)
                Case 248
                    Return TextDecoder.Decode("خارجی", 62852)
                ' Case 249 is the highest code the table handles. A code of 250 skips every label
                ' and lands in Case Else, so extending the table means adding Case 250 and upward
                ' before Case Else. Until then, callers holding a larger code get the fallback.
                Case 249
                    Return TextDecoder.Decode("خارجی", 62421)

                ' Catches every code outside 0 through 249, including negatives, 250 and above,
                ' Integer.MinValue and Integer.MaxValue, so the Select never leaves the function
                ' without reaching a Return. Example: countryCode -1 and countryCode 1000 both
                ' arrive here and produce the same Decode call.
                Case Else
                    ' The fallback uses the literal of Case 4 but the number 61114 instead of
                    ' 58871, so Decode gets a different pair than it does for code 4. The number
                    ' 61114 also appears in Case 88, there with a different literal. The method
                    ' returns no flag marking the fallback, so a caller that must know whether a
                    ' code was in range has to check 0 to 249 itself.
                    Return TextDecoder.Decode("کانادا", 61114)
            End Select


        End Function
    End Class
End Module
#End Region
