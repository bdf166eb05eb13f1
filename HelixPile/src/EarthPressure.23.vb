' Maps a rock-type code to a display colour: the code is shifted by a base value read from
' BinaryResources, and the result picks one of many fixed triples of BinaryResources indices.
' Those three integers become the red, green and blue of an opaque System.Drawing.Color. The
' mapping keeps no state, so repeated calls with the same code give the same colour as long as
' BinaryResources returns the same values.
Partial Friend Module EarthPressure

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Returns an opaque colour for rockType; codes with no matching case fall to a shared
        ''' default colour instead of raising an error.
        ''' </summary>
        Public Function GetRockTypeColor(ByVal rockType As Integer) As Color
            ' This starting value is never returned, because every branch below, Case Else
            ' included, assigns rockColor.
            Dim rockColor As New Color

            ' Cases are matched on the offset from BinaryResources.GetInt(0), not on rockType
            ' itself. For example, rockType = GetInt(0) + 5 selects Case 5, giving
            ' FromArgb(GetInt(1360), GetInt(427), GetInt(307)). The handled offsets are 0–11,
            ' 13–18, 23–26, 28 and 31–35, so offsets such as 12, 19–22, 27, 29, 30 and all
            ' negative ones reach Case Else.
            Select Case rockType - BinaryResources.GetInt(0)
                Case 0
                    ' Color.FromArgb with three arguments sets alpha to 255 and throws
                    ' ArgumentException if any component is outside 0–255, so every index used
                    ' here must resolve to a value in that range.
                    rockColor = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(351), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel))
                Case 1
                    rockColor = Color.FromArgb(BinaryResources.GetInt(899), BinaryResources.GetInt(469), BinaryResources.GetInt(398))
                Case 2
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(427))
                Case 3
                    rockColor = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(345), BinaryResources.GetInt(373))
                Case 4
                    ' Offsets 4, 26 and 34 use the same index triple and so give the same colour.
                    ' Changing one of them alone will make them differ.
                    rockColor = Color.FromArgb(BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(373), BinaryResources.GetInt(435))
                Case 5
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1360), BinaryResources.GetInt(427), BinaryResources.GetInt(307))
                Case 6
                    rockColor = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1530), BinaryResources.GetInt(427))
                Case 7
                    rockColor = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(1530), BinaryResources.GetInt(1360))
                Case 8
                    rockColor = Color.FromArgb(BinaryResources.GetInt(345), BinaryResources.GetInt(1360), BinaryResources.GetInt(435))
                Case 9
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(1360), BinaryResources.GetInt(427))
                Case 10
                    rockColor = Color.FromArgb(BinaryResources.GetInt(440), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(373))
                Case 11
                    rockColor = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(345), BinaryResources.GetInt(373))
                Case 28
                    rockColor = Color.FromArgb(BinaryResources.GetInt(351), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(427))
                Case 26
                    rockColor = Color.FromArgb(BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(373), BinaryResources.GetInt(435))
                Case 13
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(1360), BinaryResources.GetInt(373))
                Case 15
                    rockColor = Color.FromArgb(BinaryResources.GetInt(899), BinaryResources.GetInt(398), BinaryResources.GetInt(380))
                Case 33
                    rockColor = Color.FromArgb(BinaryResources.GetInt(351), BinaryResources.GetInt(345), BinaryResources.GetInt(1360))
                Case 17
                    rockColor = Color.FromArgb(BinaryResources.GetInt(469), BinaryResources.GetInt(398), BinaryResources.GetInt(1360))
                Case 32
                    ' Indices 1534 and 382 appear only in this case, so editing their stored
                    ' values affects no other rock type.
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1534), BinaryResources.GetInt(1530), BinaryResources.GetInt(382))
                Case 31
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1360), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(435))
                Case 14
                    rockColor = Color.FromArgb(BinaryResources.GetInt(469), BinaryResources.GetInt(398), BinaryResources.GetInt(380))
                Case 23
                    rockColor = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(1101))
                Case 24
                    rockColor = Color.FromArgb(BinaryResources.GetInt(345), BinaryResources.GetInt(1360), BinaryResources.GetInt(435))
                Case 25
                    rockColor = Color.FromArgb(BinaryResources.GetInt(440), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(427))
                Case 34
                    rockColor = Color.FromArgb(BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(373), BinaryResources.GetInt(435))
                Case 16
                    rockColor = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(345), BinaryResources.GetInt(373))
                Case 18
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel), BinaryResources.GetInt(427))
                Case 35
                    rockColor = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(373), BinaryResources.GetInt(1101))
                Case Else
                    ' The fallback covers every offset not listed above. If a new rock type is
                    ' added without its own case, it will show this colour.
                    rockColor = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(1530), BinaryResources.GetInt(EarthPressure.SoilLayer2.MidChannel))
            End Select
            ' The result is a new Color value, so callers can keep or change it without affecting
            ' later calls.
            Return rockColor
        End Function

    End Class
End Module
