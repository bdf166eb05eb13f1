Partial Module MOD_ImportFHWAdatabase

    Partial Public Class FHWAFoundation
        ''' <summary>
        ''' The foundation's plan coordinates, converted from its longitude and latitude as the
        ''' boring match does (scaled by 100000, then the dbl_Easting/dbl_Northing rule).
        ''' </summary>
        Public ReadOnly Property Easting As Double?
            Get
                If Not Longitude.HasValue Then Return Nothing
                Return FHWAUnitConverter.ConvertFHWAFieldToDeepFND(Longitude.Value * 100000, "tbl_DeepFoundation", "dbl_Easting")
            End Get
        End Property

        Public ReadOnly Property Northing As Double?
            Get
                If Not Latitude.HasValue Then Return Nothing
                Return FHWAUnitConverter.ConvertFHWAFieldToDeepFND(Latitude.Value * 100000, "tbl_DeepFoundation", "dbl_Northing")
            End Get
        End Property
    End Class

End Module
