Imports System.Math

Partial Module SteelDesignChecks

End Module
