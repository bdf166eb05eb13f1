Partial Module FootingModule
    Partial Public Class Footing
        ' Held only by the left-out copy MOD_Footings.Footing; the design section resets them before the cap design
        Public RAT_MAX_STR As Double = 0 'Max strength value (used for the plot)
        Public RAT_MAX_STR_MOMENT As Double = 0 'Max strength value for flexure
        Public RAT_MAX_STR_SHEAR As Double = 0 'Max strength for two way shear
    End Class
End Module
