Option Explicit On 'requires variable declaration
Option Infer Off 'will not infer variable type based on assigned value

Partial Module MOD_Seismic




End Module
