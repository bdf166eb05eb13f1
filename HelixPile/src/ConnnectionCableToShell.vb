''' <summary>
''' An empty class that declares no fields, constructors or methods.
''' </summary>
Public Class ConnnectionCableToShell
End Class
