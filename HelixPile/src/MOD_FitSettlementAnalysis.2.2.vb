Partial Module MOD_FitSettlementAnalysis

End Module
