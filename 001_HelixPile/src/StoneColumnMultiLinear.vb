Public Class StoneColumnMultiLinear
    Inherits material
    Dim TensionStrain, CompressionStrain As PileResultCopier.PYCurve


    Public Overrides Sub inputStoneColumn(TensionValues, CompressionValues)
        TensionStrain = TensionValues
        CompressionStrain = CompressionValues
    End Sub
    Public Overrides Sub printmaterial(id)
        Dim compstring, tensionstring As String
        compstring = ""
        tensionstring = ""
        For i = 1 To CompressionStrain.Pressure.Length
            compstring = compstring & vbTab & (-CompressionStrain.Displacement(CompressionStrain.Pressure.Length - i))
            tensionstring = tensionstring & vbTab & (-CompressionStrain.Pressure(CompressionStrain.Pressure.Length - i))
        Next
        For i = 1 To TensionStrain.Pressure.Length
            compstring = compstring & vbTab & (TensionStrain.Displacement(i - 1))
            tensionstring = tensionstring & vbTab & (TensionStrain.Pressure(i - 1))
        Next

        PrintLine(1, "Material" & vbTab & id & compstring & tensionstring)
    End Sub


End Class
