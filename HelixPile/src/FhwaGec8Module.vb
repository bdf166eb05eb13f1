Module FhwaGec8Module

    Public Class FhwaGec8Pile

#Region "Members"

        ''' <summary>
        ''' Stores the side curves for a particular pile type and material included in FHWA-GEC-8.
        ''' </summary>
        Public SideCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

        ''' <summary>
        ''' Stores the tip curves for a particular pile type and material included in FHWA-GEC-8.
        ''' </summary>
        Public TipCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

        Public PileDiameter As Double

#End Region

#Region "Side Interpolation Curve Numbers"
        ''' <summary>
        ''' Correlation for soils other than clays.
        ''' </summary>
        Public Const SideKindZero As Integer = 0

        ''' <summary>
        ''' Conservative correlation for non-organic clays.
        ''' </summary>
        Public Const SideKindOne As Integer = 1

        ''' <summary>
        ''' Average correlation for non-organic clays.
        ''' </summary>
        Public Const SideKindTwo As Integer = 2

        ''' <summary>
        ''' Liberal correlation for non-organic clays.
        ''' </summary>
        Public Const SideKindThree As Integer = 3

#End Region

#Region "Tip Interpolation Curve Numbers"

        ''' <summary>
        ''' Correlation for sand and gravel in dense/stiff state.
        ''' </summary>
        Public Const TipKindZero As Integer = 0

        ''' <summary>
        ''' Correlation for sand and gravel in intermediate state.
        ''' </summary>
        Public Const TipKindOne As Integer = 1

        ''' <summary>
        ''' Correlation for sand and gravel in loose/soft state.
        ''' </summary>
        Public Const TipKindTwo As Integer = 2

        ''' <summary>
        ''' Circular Hollow Steel Pile (walls of the pile go into film side of pile).
        ''' </summary>
        Public Const TipKindThree As Integer = 3

        ''' <summary>
        ''' Circular Concrete Pile or Precast concrete pile.
        ''' </summary>
        Public Const TipKindFour As Integer = 4

        ''' <summary>
        ''' Average correlation for all tip curves.
        ''' </summary>
        Public Const TipKindFive As Integer = 5

#End Region

        ''' <summary>
        ''' Both curve lists are filled here, before any lookup. The Return_ functions index
        ''' straight into them, so an object built another way must call both setup methods first.
        ''' </summary>
        Public Sub New()
            SetSideMethods()
            SetUpTipMethods()
        End Sub

        Public Sub SetSideMethods()
            Dim fhwaMgr As New PileDesignMethods.PileMethod

            fhwaMgr.SetSideMethods_FHWA_GEC8(SideCurves)
        End Sub

        Public Sub SetUpTipMethods()
            Dim fhwaMgr As New PileDesignMethods.PileMethod
            ' tipList refers to the same List object as TipCurves, so the curves added by the call
            ' land in TipCurves.
            Dim tipList As List(Of PileDesignMethods.PileMethod) = TipCurves

            fhwaMgr.SetTipMethods_FHWA_GEC8(tipList)
        End Sub

#Region "Critical Depth Evaluations"

        ''' <summary>
        ''' FHWA_GEC8 (2014) Eq.9-4. Scholar page: https://scholar.google.com/scholar?um=1&ie=UTF-8&lr&hl=en&cites=16790579865321001381
        ''' FHWA NHI-18-035 Geotechnical Engineering Circular No. 8, Third Edition Design and Construction of Driven Pile Foundations LRFD--Volume II
        ''' </summary>
        Public Function Return_fsBase_FHWA(ByRef Effective_depth_above_zcrit As Double, ByRef SideMethod As Integer, ByRef msX As ProjectInfoHelper.ProjectInfo2, ByRef PercentCohesive As Double) As Double
            Dim fs1, fs2 As Double

            ' Two fixed side curves are evaluated at the same effective depth and then blended by
            ' cohesive content.
            fs1 = SideCurves(BinaryResources.GetInt(1)).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(Effective_depth_above_zcrit, msX)
            fs2 = SideCurves(BinaryResources.GetInt(0)).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(Effective_depth_above_zcrit, msX)
            ' This is a linear blend. A PercentCohesive of 0 gives fs1, a value equal to the
            ' divisor gives fs2, and halfway gives the midpoint (fs1 = 10, fs2 = 30 gives 20).
            ' Nothing clamps the input, so values outside that range extrapolate past either
            ' curve.
            Return fs1 + (PercentCohesive / BinaryResources.GetDouble(88)) * (fs2 - fs1)

        End Function

        ''' <summary>
        ''' FHWA_GEC8 (2014) Eq.9-10.
        ''' </summary>
        ''' <returns>Tip resistance interpolated between two tip curves by the gravel percentage</returns>
        Public Function Return_qUlt(ByRef TipMethod As Integer, _
                                           ByRef effectivedepth As Double, _
                                           ByRef msx As ProjectInfoHelper.ProjectInfo2, _
                                           ByRef percentGravel As Double) As Double
            Dim cstL1 As Integer
            Dim cstL2 As Integer
            Dim qs1, qs2 As Double

            cstL1 = BinaryResources.GetInt(1)
            cstL2 = BinaryResources.GetInt(0)

            ' One TipMethod value swaps in a different pair of tip curves; every other value uses
            ' the default pair.
            If TipMethod = BinaryResources.GetInt(17) Then
                cstL1 = BinaryResources.GetInt(2)
                cstL2 = BinaryResources.GetInt(16)
            End If

            qs1 = Me.TipCurves(cstL1).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(effectivedepth, msx)
            qs2 = Me.TipCurves(cstL2).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(effectivedepth, msx)

            ' This is the same linear blend as the side case, driven by percentGravel. 0 returns
            ' qs1 and the divisor returns qs2 (qs1 = 100, qs2 = 200, a quarter of the divisor
            ' gives 125).
            Return qs1 + (qs2 - qs1) * percentGravel / BinaryResources.GetDouble(88)

        End Function

#End Region

    End Class

End Module
