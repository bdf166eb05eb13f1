Imports System.Xml

Partial Module MOD_Footings


    ''' Marker that closes the pile XML block of a footing's text (set by FootingToString, found by StringToFooting).
    Private DAGGER_SYMBOL As String = "†"
End Module
