Partial Module SoilReinforcement

    ' Support.Type codes as the support form lists them (0 tieback, 1 strut, 2 raker, 3 slab,
    ' 4 fixed, 5 spring, 6 wale support): the struts and rakers are the supports with a strut
    ' section (steel or timber).
    Public Enum FabricType
        Rangerlok = 1
        Pans = 2
        Wale = 6
    End Enum

End Module
