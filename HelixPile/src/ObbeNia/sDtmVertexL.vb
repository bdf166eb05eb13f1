Imports HelixPile
Namespace ObbeNia

    ''' <summary>
    ''' DTM VERTEX with TAG
    ''' </summary>
    ''' <remarks></remarks>
    Public Class sDtmVertexL
        Inherits sVertexType

        Public Property id As Integer
        Public Property name As String


        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns a shallow MemberwiseClone copy, so id and name are copied but any referenced
        ''' objects are shared with the source.
        ''' </summary>
        Public Function clone() As sDtmVertexL
            Return DirectCast(Me.MemberwiseClone, sDtmVertexL)
        End Function

    End Class


End Namespace
