' Builds the column alias table for the Excel importer: the constructor fills _columnAliases with
' 18 string pairs, each key and value decoded by TextDecoder.Decode when the object is
' constructed.
Partial Module BoreholeImport
    Partial Public Class DingoExcelImporter

        Public Sub New()
            ' The collection initializer calls Dictionary.Add for each pair, so two entries that
            ' decode to the same key throw ArgumentException and the importer cannot be
            ' constructed, while repeated values are allowed. The default string comparer is
            ' case-sensitive, so a lookup must match a key's exact casing. Any dictionary already
            ' held in the field is replaced.
            Me._columnAliases = New Dictionary(Of String, String)() From {
                {TextDecoder.Decode("", 62827), TextDecoder.Decode("", 62870)},
                {TextDecoder.Decode("", 63421), TextDecoder.Decode("", 63712)},
                {TextDecoder.Decode("", 57973), TextDecoder.Decode("", 60686)},
                {TextDecoder.Decode("", 61952), TextDecoder.Decode("", 57850)},
                {TextDecoder.Decode("", 59278), TextDecoder.Decode("", 59060)},
                {TextDecoder.Decode("", 60281), TextDecoder.Decode("", 60873)},
                {TextDecoder.Decode("", 59050), TextDecoder.Decode("", 60616)},
                {TextDecoder.Decode("", 59667), TextDecoder.Decode("", 60940)},
                {TextDecoder.Decode("", 62238), TextDecoder.Decode("", 61785)},
                {TextDecoder.Decode("", 62490), TextDecoder.Decode("", 63622)},
                {TextDecoder.Decode("", 62743), TextDecoder.Decode("", 62336)},
                {TextDecoder.Decode("", 61141), TextDecoder.Decode("", 62870)},
                {TextDecoder.Decode("", 61810), TextDecoder.Decode("", 63196)},
                {TextDecoder.Decode("", 58094), TextDecoder.Decode("", 59979)},
                {TextDecoder.Decode("", 61366), TextDecoder.Decode("", 63721)},
                {TextDecoder.Decode("", 58372), TextDecoder.Decode("", 59060)},
                {TextDecoder.Decode("", 58180), TextDecoder.Decode("", 60812)},
                {TextDecoder.Decode("", 60123), TextDecoder.Decode("", 61500)}
            }
        End Sub
    End Class
End Module
