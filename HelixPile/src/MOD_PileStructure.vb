Module MOD_PileStructure
    ' Helical_Pile.GeneralType: 0 the general pile, as the bridge's piles take it ("general"); the
    ' pier's default piles are free-headed general piles.
    Public Enum GeneralTypeEnum
        FreeHead = 0
    End Enum
End Module
