''' <summary>
''' Declares a module that currently holds no members or behavior.
''' </summary>
Module MOD_PileFins

End Module
