Partial Module SteelDesignChecks

End Module
