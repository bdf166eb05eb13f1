Partial Module SlopeStability

    Public Function PAR_Sample() As String

        Dim strTemp As String

        strTemp = "" &
        TextDecoder.Decode("", 58135) &
        TextDecoder.Decode("", 63212) &
        TextDecoder.Decode("", 57636) &
        TextDecoder.Decode("", 59996) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 62152) &
TextDecoder.Decode("", 62820) &
TextDecoder.Decode("", 62565) &
TextDecoder.Decode("", 62607) &
TextDecoder.Decode("", 57675) &
TextDecoder.Decode("", 60858) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 58465) &
TextDecoder.Decode("", 62848) &
TextDecoder.Decode("", 59885) &
TextDecoder.Decode("", 61364) &
TextDecoder.Decode("", 62267) &
TextDecoder.Decode("", 57760) &
TextDecoder.Decode("", 57400) &
TextDecoder.Decode("", 58915) &
TextDecoder.Decode("", 60138) &
TextDecoder.Decode("", 59597) &
TextDecoder.Decode("", 57686) &
TextDecoder.Decode("", 62928) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 60467) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 61544) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 59397) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 63451) &
TextDecoder.Decode("", 63566) &
TextDecoder.Decode("", 61287) &
TextDecoder.Decode("", 61276) &
TextDecoder.Decode("", 60987) &
TextDecoder.Decode("", 59696) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 61115) &
TextDecoder.Decode("", 60961) &
TextDecoder.Decode("", 60235) &
TextDecoder.Decode("", 61143) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 58794) &
TextDecoder.Decode("", 60961) &
TextDecoder.Decode("", 61071) &
TextDecoder.Decode("", 61143) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 58537) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 57473) &
TextDecoder.Decode("", 57373) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 58506) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 62904) &
TextDecoder.Decode("", 57782) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 57685) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 57471) &
TextDecoder.Decode("", 58641) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 62346) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 63611) &
TextDecoder.Decode("", 60328) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 58424) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 61155) &
TextDecoder.Decode("", 63014) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 63742) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 57737) &
TextDecoder.Decode("", 61730) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 63112) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 59142) &
TextDecoder.Decode("", 57975) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 61161) &
TextDecoder.Decode("", 62418) &
TextDecoder.Decode("", 58519) &
TextDecoder.Decode("", 58869) &
TextDecoder.Decode("", 62755) &
TextDecoder.Decode("", 60725) &
TextDecoder.Decode("", 59885)

        Return strTemp

    End Function


End Module
