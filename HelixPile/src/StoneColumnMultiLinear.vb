''' <summary>
''' Holds a multilinear material made of two P-y response curves, one for tension and one for
''' compression, which inputStoneColumn sets and printmaterial needs. printmaterial writes one
''' tab-separated line to file number 1. It gives all y values and then all P values, with the
''' compression points reversed and negated ahead of the tension points.
''' </summary>
Public Class StoneColumnMultiLinear
    Inherits material
    Dim TensionStrain, CompressionStrain As MOD_HelicalPileResults.PYresponse


    Public Overrides Sub inputStoneColumn(TensionValues, CompressionValues)
        TensionStrain = TensionValues
        CompressionStrain = CompressionValues
    End Sub
    Public Overrides Sub printmaterial(id)
        Dim compstring, tensionstring As String
        compstring = ""
        tensionstring = ""
        For i = 1 To CompressionStrain.P.Length
            compstring = compstring & vbTab & (-CompressionStrain.y(CompressionStrain.P.Length - i))
            tensionstring = tensionstring & vbTab & (-CompressionStrain.P(CompressionStrain.P.Length - i))
        Next
        For i = 1 To TensionStrain.P.Length
            compstring = compstring & vbTab & (TensionStrain.y(i - 1))
            tensionstring = tensionstring & vbTab & (TensionStrain.P(i - 1))
        Next

        PrintLine(1, "Material" & vbTab & id & compstring & tensionstring)
    End Sub


End Class
