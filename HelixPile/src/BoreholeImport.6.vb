Partial Module BoreholeImport
    Partial Public Class BoreholeRowExtractor
        ''' <summary>
        ''' Maps a soil description to an integer soil code by exact whole-string match on the
        ''' Vietnamese text. The codes are not unique: several descriptions share 26 or 1, so a
        ''' result cannot be mapped back to a single description.
        ''' </summary>
        Public Shared Function GetGeologyKnownSoil(ByVal soilDescription As String) As Integer
            ' Select Case takes the first Case whose string equals the input, so for a description
            ' listed twice the earlier entry decides the value. Any text not listed, including
            ' Nothing or text with extra spaces, reaches Case Else.
            Select Case soilDescription
                Case "Cát lẫn bụi, màu xám tro nhạt, xám tối"
                    Return 26
                Case "Sét pha, màu xám gụ"
                    Return 26
                Case "Bùn sét"
                    Return 262
                Case "Bùn á sét"
                    Return 260
                Case "Bùn"
                    Return 1
                Case "Bùn á cát"
                    Return 1
                Case "Sét pha"
                    Return 1
                Case "Cát pha"
                    Return 80
                Case "Cát sét"
                    Return 26
                Case "Cát sét, màu đỏ"
                    Return 42
                Case "Đá sa thạch"
                    Return 25
                Case "Dăm đá"
                    Return 67
                Case "Sạn"
                    Return 68
                Case "Vôi"
                    Return 69
                Case "Đá vôi"
                    Return 70
                Case "Sét xám đen, xám tro"
                    Return 19
                Case "Sét xanh lam"
                    Return 71
                Case "Sét màu xám đen"
                    Return 66
                Case "Sét mầu trắng, trắng sáng"
                    Return 77
                Case "Sét loang lổ vàng đỏ và xám"
                    Return 75
                Case "Sét pha màu nâu đỏ"
                    Return 76
                Case "Sét pha màu xám nâu"
                    Return 43
                Case "Cát xốp"
                    Return 78
                Case "Than bùn"
                    Return 79
                Case "Bùn sét"
                    Return 262
                Case "Cát pha xám đen nâu"
                    Return 81
                Case "Bùn sét xen kẹp cát mịn"
                    Return 37
                Case "Bùn than bùn"
                    Return 39
                Case "Than bùn"
                    Return 172
                Case "Bùn sét màu xám nâu"
                    Return 258
                Case "Cát sét, màu nâu"
                    Return 259
                Case "Sét pha màu xám vàng"
                    Return 304
                Case "Sét pha mất một phần hệ thực vật"
                    Return 54
                Case "Bùn sét xen kẹp sét"
                    Return 306
                Case "Cát sét xen kẹp bùn sét"
                    Return 263
                ' Unknown descriptions return 1, the same value as Bùn, Bùn á cát and Sét pha, so
                ' callers cannot tell an unmatched description from those three.
                Case Else
                    Return 1
            End Select
        End Function

        ''' <summary>
        ''' Normalizes a secondary code to lower case for the eleven listed codes. Matching is done
        ''' on the upper-cased input, so wp, Wp and WP all return wp.
        ''' </summary>
        Public Function GetGeologySecondaryCode(ByVal code As String) As String
            ' ToUpper is called directly on the argument, so a Nothing code raises
            ' NullReferenceException instead of reaching Case Else.
            Select Case code.ToUpper()
                ' A bare W gives the same result as WP rather than a code of its own.
                Case "W"
                    Return "wp"
                Case "WL"
                    Return "wl"
                Case "WT"
                    Return "wt"
                Case "WP"
                    Return "wp"
                Case "WPR"
                    Return "wpr"
                Case "WR"
                    Return "wr"
                Case "WH"
                    Return "wh"
                Case "WG"
                    Return "wg"
                Case "WK"
                    Return "wk"
                Case "WQ"
                    Return "wq"
                Case "WF"
                    Return "wf"
                ' Unlisted codes yield an empty string, not Nothing, so callers can test the
                ' result by its length.
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Translates an integer soil code to a textual main code. The keys form their own set; for
        ''' example, knownSoil 35 returns BUN and 14 returns CAPHA_MAMDO.
        ''' </summary>
        Public Shared Function GetMainCodeFromKnownSoil(ByVal knownSoil As Integer) As String
            Select Case knownSoil
                Case 15
                    Return "CAPHA"
                Case 49
                    Return "BUCUCSOL1_MTRAT2"
                Case 45
                    Return "CATMIN_VUA_CHAT_XOP"
                Case 0
                    Return "THANBUN"
                Case 35
                    Return "BUN"
                Case 20
                    Return "SETCUNGTRANGTHAIDEO"
                Case 14
                    Return "CAPHA_MAMDO"
                Case 21
                    Return "SET_MTRANG_TSANG"
                Case 22
                    Return "SET_NAU_NHAT"
                Case 23
                    Return "BOT"
                Case 24
                    Return "DAM"
                Case 8
                    Return "CAT_XOP"
                Case 25
                    Return "CAT_CHATTRUNGBINH"
                Case 19
                    Return "SETPHA_NAUDEN"
                Case 32
                    Return "DAT_DAP"
                Case 29
                    Return "SETPHA_MNAU_DO"
                Case 30
                    Return "SETPHA_NAU"
                Case 31
                    Return "SETPHA_MDO"
                Case 33
                    Return "CATSET_MDO"
                Case 34
                    Return "CATSET"
                Case 36
                    Return "BUNCAT"
                Case 37
                    Return "SETXAMDEN_XAMTRO"
                Case 38
                    Return "SETPHAMTPHANHETHUCVAT"
                Case 39
                    Return "SETMXNAU"
                Case 40
                    Return "VUN_MTRO"
                Case 41
                    Return "SETXANHLAM"
                Case 42
                    Return "SETCU"
                Case 43
                    Return "DATLAYTU_XAYDUNG"
                ' Any unlisted integer, such as 99, returns this fixed Vietnamese placeholder text
                ' rather than an empty string. The result is therefore never empty, and callers
                ' must compare against this literal to detect an unsupported code.
                Case Else
                    Return "Chưa hỗ trợ"
            End Select
        End Function
    End Class
End Module
