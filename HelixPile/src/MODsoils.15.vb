Imports PileGroup


Partial Module MODsoils
End Module
