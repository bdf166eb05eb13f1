Partial Module SupportElements

    ' Codes of ConnectionTypeStart/ConnectionTypeEnd: the item type a support element is attached to
    ' (a support found by ReturnSupportFromTag is 33, as CalculationModule.5 sets it).
    ' Beam: a beam (a tunnel instance's lining) that support elements start at; no file names its code, so it
    ' is taken as 35, the one start code CalculationModule.5 sets without finding a support or support element.
    Public Enum ConnectionType
        AtNailingFabric = 33
        Beam = 35
    End Enum

End Module
