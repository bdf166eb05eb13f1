''' <summary>
''' Declares an empty helper class and a record of eight untyped public fields.
''' </summary>
Class SectionHelper
End Class

Friend Class SectionRecord


    Public Xi, Zeta, id, Alpha, Beta As Object, Gamma, Delta, Epsilon
End Class
