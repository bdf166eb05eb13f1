''' <summary>
''' Declares a public class that defines no members or behavior here.
''' </summary>
Public Class FRM_NonHelicalSections

End Class
