Namespace HelixPile.Tests
    ' The unit conversion of the FHWA database import (MOD_ImportFHWAdatabase*.vb,
    ' FHWAUnitConverter), called as the import calls it for a registered table field.
    Public Class FhwaUnitConverterTests
        <Fact>
        Public Sub RegisteredLoadTestDisplacementInMillimetresComesBackInCentimetres()
            ' dbl_DisplGeneric is stored in mm and registered as a SmallLength: 25.4 mm is 2.54 cm.
            Dim v = Global.HelixPile.MOD_ImportFHWAdatabase.FHWAUnitConverter.ConvertFHWAFieldToDeepFND(25.4, "tbl_LoadTestStatic", "dbl_DisplGeneric")
            Assert.Equal(2.54, v.Value, 9)
        End Sub
    End Class
End Namespace
