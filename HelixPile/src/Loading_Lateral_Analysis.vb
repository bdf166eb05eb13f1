''' <summary>
''' Declares a public class that has no fields, methods or behavior.
''' </summary>
Public Class Loading_Lateral_Analysis

End Class
