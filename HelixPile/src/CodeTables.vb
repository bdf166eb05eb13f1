' Holds program-wide pile state: some flags are set once, when the module initializes, by testing
' a BinaryResources.GetInt value against zero, others start False, and there are integer codes
' zero through six.
Partial Module CodeTables
    Public IsPileCheckEnabled As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsPileAutoSaveEnabled As Boolean
    Public IsPileLocked As Boolean
    Public IsPileVisible As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsPileHidden As Boolean
    Public IsPileRounded As Boolean = BinaryResources.GetInt(1) <> 0
    ''' <summary>
    ''' Stays Nothing until other code assigns it, so check it before indexing or taking its length.
    ''' </summary>
    Public PileSettlementCriteria() As FailureCriteria.CriterionSettings
    Public PileHandler As FactorTable
    Public IsPileReversed As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsPileSorted As Boolean = BinaryResources.GetInt(1) <> 0
    Public TorqueFactorProfiles() As TorqueFactorProfile
    Public Const CodeZero As Integer = 0
    Public Const CodeOne As Integer = 1
    Public Const CodeTwo As Integer = 2
    Public Const CodeThree As Integer = 3
    Public Const CodeFour As Integer = 4
    Public Const CodeFive As Integer = 5
    Public Const CodeSix As Integer = 6

End Module
