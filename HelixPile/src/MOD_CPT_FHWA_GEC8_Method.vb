''' <summary>
''' Computes FHWA GEC8 unit shaft friction and unit tip resistance by interpolating between a lower
''' and an upper resistance curve by a percentage. The constructor fills CapMethodsFS and
''' TipMethodsFS through PileDesignMethods.PileMethod, and the constants below serve as indexes into
''' those lists. Only the first resistance model of each curve is evaluated.
''' </summary>
Module MOD_CPT_FHWA_GEC8_Method

    Public Class CPT_FHWA_GE8

        '   This module contains functions and methods fr calculation of ulitmate pile capacity stresses
        '   controlled by the local soil strength parameters.

        Public CapMethodsFS As New List(Of PileDesignMethods.PileMethod)
        Public TipMethodsFS As New List(Of PileDesignMethods.PileMethod)

        Sub New()
            SetSideMethods()
            SetUpTipMethods()
        End Sub

        Public Const FHWA_GEC8_BaseLine As Integer = 0
        Public Const FHWA_GEC8_UpperLimit As Integer = 1
        Public Const FHWA_GEC8_Bustamante As Integer = 2
        Public Const FHWA_GEC8_NEN_6743 As Integer = 3
        Public Const TIP_CFA_BaseLine As Integer = 0
        Public Const TIP_CFA_UpperLimit As Integer = 1
        Public Const TIP_Bustamante As Integer = 2
        Public Const TIP_DDpilesLow As Integer = 3
        Public Const TIP_DDpilesAve As Integer = 4
        Public Const TIP_DDpilesUpper As Integer = 5

        Public PercentToUpperLimit As Double ' = (fs - fsBase) / (fsUpper - fsLower) in Percent 0-100

        Sub SetSideMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetSideMethods_FHWA_GEC8(CapMethodsFS)
        End Sub

        Sub SetUpTipMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetTipMethods_FHWA_GEC8((TipMethodsFS))
        End Sub
        ''' <summary>
        ''' Blends the baseline and upper-limit curves in a straight line at qC; e.g. values of 50
        ''' and 90 at PercentP 25 give 60. PercentP is not clamped, so values outside 0–100
        ''' extrapolate.
        ''' </summary>
        Function Return_fsBase_FHWA(ByRef qC As Double, ByRef SOIL_TYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double) As Double

            Dim fsBase As Double = CapMethodsFS(FHWA_GEC8_BaseLine).ResistanceModels(0).ReturnVal(qC, MyI)
            Dim fsFull As Double = CapMethodsFS(FHWA_GEC8_UpperLimit).ResistanceModels(0).ReturnVal(qC, MyI)

            Return fsBase + PercentP / 100.0 * (fsFull - fsBase)
        End Function

        Function Return_qUlt(ByRef PILEINSTALL As Integer, ByRef qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PERCENTp As Double) As Double

            Dim GROUPCURVE1 As Integer = TIP_CFA_BaseLine
            Dim GROUPCURVE2 As Integer = TIP_CFA_UpperLimit

            ' Install code 6 switches to the DDpilesLow and DDpilesUpper curves. Every other code
            ' uses the CFA baseline and upper-limit curves, blended the same way as shaft
            ' friction.
            If PILEINSTALL = 6 Then

                GROUPCURVE1 = TIP_DDpilesLow
                GROUPCURVE2 = TIP_DDpilesUpper

            End If

            Dim QTIP_BASE As Double = TipMethodsFS(GROUPCURVE1).ResistanceModels(0).ReturnVal(qC, MyI)
            Dim QTIP_LIM As Double = TipMethodsFS(GROUPCURVE2).ResistanceModels(0).ReturnVal(qC, MyI)

            Return QTIP_BASE + (QTIP_LIM - QTIP_BASE) * PERCENTp / 100.0

        End Function
    End Class

End Module
