''' <summary>
''' Pile cap data: PILE_CAP_SHAPE holds a reusable cap geometry with outline dimensions, a row and
''' column count and one PILE_LOC per pile, while PILE_CAP places a named cap at an X, Y, Z point
''' with a load group and its helical piles. PILE_CAP_SHAPES is module-wide, shared by every caller.
''' </summary>
Module MOD_PILE_CAP
    Public PILE_CAP_SHAPES() As PILE_CAP_SHAPE
    Public Class PILE_CAP_SHAPE
        Public Const SHAPE_RECT As Integer = 0
        Public Const SHAPE_CIRCULAR As Integer = 1
        Public Const SHAPE_NGONAL As Integer = 2
        Public NAME As String = "New pile cap"
        Public WIDTH As Double
        Public LENGTH As Double
        Public HEIGHT_CENTER As Double
        Public HEIGHT_OUTSIDE As Double
        Public B_CENTER As Double

        Public nROWS As Integer
        Public nCOLS As Integer
        Public Structure PILE_LOC
            Public xREL As Double
            Public yREL As Double
            Public LPILE As Double
            Public Lfree As Double
            Public iSECTION As Integer
        End Structure
        Public PILE_LOCS() As PILE_LOC

        Public OPT_SAME_PILES As Boolean
    End Class
    Public Class PILE_CAP
        Public NAME As String
        Public Z As Double
        Public X As Double
        Public Y As Double
        Public CAP_LOAD As Loads.LoadGroup
        Public MyPiles() As MOD_Helical.Helical_Pile
    End Class
End Module
