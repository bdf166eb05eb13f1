Partial Module MODsoils

End Module
