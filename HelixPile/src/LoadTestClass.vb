' Codes of a load test record (MOD_LoadTest.LoadTest) under the names the Dingo import gives them.
Public Class LoadTestClass
    ' LoadTest.LoadTestType: 0 static, 1 Osterberg (loaded at the toe), 2 Statnamic, 3 CapWap
    Public Enum LoadTestType
        VerticalTensionGround = MOD_LoadTest.LoadTest.LoadTestType_STD
        VerticalCompressionToe = MOD_LoadTest.LoadTest.LoadTestType_OST
        VerticalCompressionCapacity = MOD_LoadTest.LoadTest.LoadTestType_CAP
    End Enum
    ' LoadTest.LoadType: compression or tension (uplift), as GetLoadTypeFromDisplacementSum gives them
    Public Enum LoadType
        Butto = MOD_LoadTest.LoadTest.LoadType_C
        UpliftCreep = MOD_LoadTest.LoadTest.LoadType_T
    End Enum
End Class
