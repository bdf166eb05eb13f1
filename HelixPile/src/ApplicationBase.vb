' The program's general settings that the calculation reports read.
Module ApplicationBase

    ' Digits after the comma of the values the reports write (the estimate reports round to it).
    ' No file sets it: 2 is a chosen default.
    Public iNumbersAfterComma As Integer = 2

End Module
