Partial Module SupportElements

    ' Codes of ConnectionTypeStart/ConnectionTypeEnd: the item type a support element is attached to
    ' (a support found by ReturnSupportFromTag is 33, as CalculationModule.5 sets it).
    Public Enum ConnectionType
        AtNailingFabric = 33
    End Enum

End Module
