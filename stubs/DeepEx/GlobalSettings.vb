' Stand-in for the global settings and global variables of the companion library DeepEx (not the real
' library: no folder here holds it). Only the members HelixPile's callers name, with the values their
' uses give:
' - PrB and PrN are the widths the wall-file reader skips after a field: PrB after a one-character
'   separator (and, as its Boolean argument, "leave the separator out"), PrN after a line break, the
'   role WallBeta.DELIMITER_Length (2, vbCrLf) plays in the reader's repeat in WallDesign.18.vb.
' - oIni.oProVer / oIni.oPreProVer are the file versions the readers test, each the number its name
'   carries, as the same repeat writes them out (If Version >= 280 ...). oIni.ConcreteEffectIDefault is
'   the value a wall read from a file older than version 298 takes (24.0, as that repeat sets it).
' - N0, N1, N2, N3, N16, N100 and N180 are the numbers their names say; qNAN is the quiet
'   not-a-number (Double.NaN) a result that an element does not have is given.

Namespace Global.DeepEx

    Public Module GlobalSettings
        Public Const PrB As Integer = 1
        Public Const PrN As Integer = 2

        Public Class oIni
            Public Const ConcreteEffectIDefault As Double = 24.0
            Public Class oProVer
                Public Const ver15 As Double = 15
                Public Const ver212 As Double = 212
                Public Const ver253 As Double = 253
                Public Const ver254 As Double = 254
                Public Const ver255 As Double = 255
                Public Const ver256 As Double = 256
                Public Const ver262 As Double = 262
                Public Const ver263 As Double = 263
                Public Const ver265 As Double = 265
                Public Const ver266 As Double = 266
                Public Const ver267 As Double = 267
                Public Const ver268 As Double = 268
                Public Const ver269 As Double = 269
                Public Const ver270 As Double = 270
                Public Const ver271 As Double = 271
                Public Const ver272 As Double = 272
                Public Const ver273 As Double = 273
                Public Const ver274 As Double = 274
                Public Const ver275 As Double = 275
                Public Const ver276 As Double = 276
                Public Const ver277 As Double = 277
                Public Const ver278 As Double = 278
                Public Const ver280 As Double = 280
                Public Const ver281 As Double = 281
                Public Const ver282 As Double = 282
                Public Const ver283 As Double = 283
                Public Const ver284 As Double = 284
                Public Const ver285 As Double = 285
                Public Const ver290 As Double = 290
                Public Const ver292 As Double = 292
                Public Const ver293 As Double = 293
                Public Const ver294 As Double = 294
                Public Const ver295 As Double = 295
                Public Const ver296 As Double = 296
                Public Const ver297 As Double = 297
                Public Const ver298 As Double = 298
                Public Const ver299 As Double = 299
                Public Const ver300 As Double = 300
                Public Const ver301 As Double = 301
                Public Const ver302 As Double = 302
            End Class
            Public Class oPreProVer
                Public Const ver215 As Double = 215
                Public Const ver259 As Double = 259
            End Class
        End Class
    End Module

    Public Module GlobalVariables
        Public Const N0 As Integer = 0
        Public Const N1 As Integer = 1
        Public Const N2 As Integer = 2
        Public Const N3 As Integer = 3
        Public Const N16 As Integer = 16
        Public Const N100 As Integer = 100
        Public Const N180 As Integer = 180
        Public Const qNAN As Double = Double.NaN
    End Module

End Namespace
