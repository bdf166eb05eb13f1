''' <summary>
''' Declares a public class that holds no fields, methods or behavior.
''' </summary>
Public Class Bearings

End Class
