Partial Module CodeTables
    Partial Public Class PileModel

        ''' <summary>
        ''' Each treatment from 0 to 22 selects a fixed key that is passed to TextDecoder.Decode,
        ''' and the decoded text is returned as the code. Any other value, negatives included,
        ''' reaches Case Else, which uses key 57394, the same key as case 0. For example, treatment
        ''' 23 or -1 returns the same code as treatment 0.
        ''' </summary>
        Public Shared Function GetPileTipTreatmentCode(treatment As Integer) As String
            Select Case treatment
                Case 0 : Return TextDecoder.Decode("", 57394)
                Case 1 : Return TextDecoder.Decode("", 57981)
                Case 2 : Return TextDecoder.Decode("", 58696)
                Case 3 : Return TextDecoder.Decode("", 62706)
                Case 4 : Return TextDecoder.Decode("", 57351)
                Case 5 : Return TextDecoder.Decode("", 61604)
                Case 6 : Return TextDecoder.Decode("", 63171)
                Case 7 : Return TextDecoder.Decode("", 62007)
                Case 8 : Return TextDecoder.Decode("", 61693)
                Case 9 : Return TextDecoder.Decode("", 59826)
                Case 10 : Return TextDecoder.Decode("", 60209)
                Case 11 : Return TextDecoder.Decode("", 57746)
                Case 12 : Return TextDecoder.Decode("", 58144)
                Case 13 : Return TextDecoder.Decode("", 61236)
                ' This case passes key 58144, the same key as case 12, so treatments 12 and 14
                ' produce the same code string.
                Case 14 : Return TextDecoder.Decode("", 58144)
                Case 15 : Return TextDecoder.Decode("", 59733)
                Case 16 : Return TextDecoder.Decode("", 62085)
                Case 17 : Return TextDecoder.Decode("", 63651)
                Case 18 : Return TextDecoder.Decode("", 61094)
                Case 19 : Return TextDecoder.Decode("", 61692)
                Case 20 : Return TextDecoder.Decode("", 59988)
                Case 21 : Return TextDecoder.Decode("", 59532)
                Case 22 : Return TextDecoder.Decode("", 58820)
                Case Else : Return TextDecoder.Decode("", 57394)
            End Select
        End Function

        ''' <summary>
        ''' The same 0 to 22 range is covered as in GetPileTipTreatmentCode, but several keys
        ''' repeat, so distinct treatments can share one description. Key 60101 serves treatments 4,
        ''' 10, 16 and 19, and key 59696 serves 5, 11, 17 and 20. Case Else reuses key 62150 from
        ''' case 0, so an unknown treatment returns the description of treatment 0.
        ''' </summary>
        Public Shared Function GetPileTipTreatmentDescription(treatment As Integer) As String
            Select Case treatment
                Case 0 : Return TextDecoder.Decode("", 62150)
                Case 1 : Return TextDecoder.Decode("", 58903)
                Case 2 : Return TextDecoder.Decode("", 63403)
                Case 3 : Return TextDecoder.Decode("", 58807)
                Case 4 : Return TextDecoder.Decode("", 60101)
                Case 5 : Return TextDecoder.Decode("", 59696)
                Case 6 : Return TextDecoder.Decode("", 59697)
                Case 7 : Return TextDecoder.Decode("", 57560)
                Case 8 : Return TextDecoder.Decode("", 59364)
                Case 9 : Return TextDecoder.Decode("", 61572)
                Case 10 : Return TextDecoder.Decode("", 60101)
                Case 11 : Return TextDecoder.Decode("", 59696)
                Case 12 : Return TextDecoder.Decode("", 60274)
                Case 13 : Return TextDecoder.Decode("", 61984)
                Case 14 : Return TextDecoder.Decode("", 61941)
                Case 15 : Return TextDecoder.Decode("", 60895)
                Case 16 : Return TextDecoder.Decode("", 60101)
                Case 17 : Return TextDecoder.Decode("", 59696)
                Case 18 : Return TextDecoder.Decode("", 60056)
                Case 19 : Return TextDecoder.Decode("", 60101)
                Case 20 : Return TextDecoder.Decode("", 59696)
                Case 21 : Return TextDecoder.Decode("", 62455)
                Case 22 : Return TextDecoder.Decode("", 61409)
                Case Else : Return TextDecoder.Decode("", 62150)
            End Select
        End Function

        ' Give me the code, and I'll give you back the INT of the enum
        Public Shared Function GetPileTipTreatmentFromCode(code As String) As Integer

            ' The check runs before Trim because calling Trim on Nothing would throw. Nothing is
            ' the only input that returns -1 directly.
            If code Is Nothing Then Return -1
            ' Trim removes leading and trailing whitespace before comparing, so " X " matches the
            ' same case as "X". The Case expressions are not constants, so Select Case decodes and
            ' compares them in order until one matches. A code that matches late therefore costs
            ' more Decode calls than one that matches early.
            Select Case code.Trim()
                ' Each match returns an integer read from BinaryResources.GetInt at the given
                ' index rather than a literal, so the result depends on what that index holds.
                Case TextDecoder.Decode("", 62040) : Return BinaryResources.GetInt(0)
                Case TextDecoder.Decode("", 58597) : Return BinaryResources.GetInt(3)
                Case TextDecoder.Decode("", 61533) : Return BinaryResources.GetInt(2)
                Case TextDecoder.Decode("", 61696) : Return BinaryResources.GetInt(15)
                Case TextDecoder.Decode("", 58432) : Return BinaryResources.GetInt(16)
                ' Index 1 is returned here and for three other codes further down, and it is also
                ' the Case Else result. Those codes therefore give the same result as an
                ' unrecognised code.
                Case TextDecoder.Decode("", 61634) : Return BinaryResources.GetInt(1)
                Case TextDecoder.Decode("", 57923) : Return BinaryResources.GetInt(17)
                Case TextDecoder.Decode("", 62955) : Return BinaryResources.GetInt(18)
                Case TextDecoder.Decode("", 60521) : Return BinaryResources.GetInt(19)
                Case TextDecoder.Decode("", 60353) : Return BinaryResources.GetInt(20)
                Case TextDecoder.Decode("", 58003) : Return BinaryResources.GetInt(21)
                Case TextDecoder.Decode("", 62431) : Return BinaryResources.GetInt(22)
                ' The index for this code comes from ColumnTwentyThree instead of a numeric
                ' literal, so changing that value changes what this code returns.
                Case TextDecoder.Decode("", 63738) : Return BinaryResources.GetInt(ColumnTwentyThree)
                Case TextDecoder.Decode("", 59613) : Return BinaryResources.GetInt(1)
                Case TextDecoder.Decode("", 59693) : Return BinaryResources.GetInt(24)
                Case TextDecoder.Decode("", 60437) : Return BinaryResources.GetInt(25)
                Case TextDecoder.Decode("", 57764) : Return BinaryResources.GetInt(26)
                Case TextDecoder.Decode("", 61461) : Return BinaryResources.GetInt(27)
                Case TextDecoder.Decode("", 62201) : Return BinaryResources.GetInt(28)
                Case TextDecoder.Decode("", 63281) : Return BinaryResources.GetInt(14)
                Case TextDecoder.Decode("", 62304) : Return BinaryResources.GetInt(1)
                Case TextDecoder.Decode("", 60781) : Return BinaryResources.GetInt(66)
                Case TextDecoder.Decode("", 57914) : Return BinaryResources.GetInt(42)
                Case TextDecoder.Decode("", 62951) : Return BinaryResources.GetInt(67)
                Case TextDecoder.Decode("", 58039) : Return BinaryResources.GetInt(68)
                Case TextDecoder.Decode("", 60644) : Return BinaryResources.GetInt(1)

                ' A non-null code that matches no case falls back to index 1 rather than -1, so
                ' unknown text cannot be told apart from the codes that also map to index 1.
                Case Else : Return BinaryResources.GetInt(1)
            End Select

        End Function

        Public Shared Function GetPileTipTreatmentDescriptionFromCode(code As String) As String

            ' The code is first turned into an integer, which then selects a description. A code
            ' of Nothing gives -1, which falls to the Case Else branch of
            ' GetPileTipTreatmentDescription and returns the same description as treatment 0.
            Return GetPileTipTreatmentDescription(GetPileTipTreatmentFromCode(code))


        End Function

    End Class
End Module
