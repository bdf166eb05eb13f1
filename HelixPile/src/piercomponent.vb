Public Class piercomponent


    Public sectionId As Integer
    ''' <summary>
    ''' Η κλίση του Τμήματος.
    ''' </summary>
    ''' <remarks></remarks>
    Public angle As Double

End Class
