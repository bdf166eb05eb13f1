''' <summary>
''' Turns a soil value and a unit weight into a coefficient through a three-step chain. SoilProfile
''' converts both inputs to one unit system. SoilProfiling sorts the converted pair into a class
''' code using log-log boundary tests. ReturnCsVal interpolates that class's low/mid/high triple at
''' P. Returnfs runs the chain and can scale the result by a capped safety-factor ratio, and
''' Return_Qult separately interpolates on Cs with a perimeter-and-span reduction. The class holds
''' no instance state, and every threshold and coefficient is read from BinaryResources.
''' </summary>
Module CapacityFormulas
    Public Class ShaftCapacity
        ''' <summary>
        ''' These are the class codes matched in ReturnCsVal, where code 0 also shares class V's
        ''' coefficients.
        ''' </summary>
        Public Const SoilClassI As Integer = 1
        Public Const SoilClassII As Integer = 2
        Public Const SoilClassIII As Integer = 3
        Public Const SoilClassIV As Integer = 4
        Public Const SoilClassV As Integer = 5

        ''' <summary>
        ''' The base result is multiplied by FS / (resource 93 × virtualfFs), capped at resource 9.
        ''' With virtualfFs = 0 and a positive FS the ratio becomes +Infinity, so the cap value is
        ''' used.
        ''' </summary>
        Public Function Returnfs(ByRef SoilType As Double, ByRef VolWeight As Double, ByRef unitGr As ProjectInfoHelper.ProjectInfo2, ByRef p As Double, ByRef FS As Double, ByRef virtualfFs As Double) As Double
            Return Math.Min(FS / (BinaryResources.GetDouble(93) * virtualfFs), BinaryResources.GetDouble(9)) * Returnfs(SoilType, VolWeight, unitGr, p)
        End Function
        Public Function Returnfs(ByRef SoilType As Double, ByRef VolWeight As Double, ByRef unitGr As ProjectInfoHelper.ProjectInfo2, ByRef p As Double) As Double

            Dim Profile As Integer = SoilProfile(SoilType, VolWeight, unitGr)
            ' VolWeight enters this product unconverted, while the classification used a
            ' unit-converted copy of it.
            Return ReturnCsVal(Profile, p) * VolWeight

        End Function
        Public Function ReturnCsVal(ByRef SoilProfile As Integer, ByRef P As Double) As Double
            Dim _VLow, _VMed, _VHigh As Double
            ' A SoilProfile outside 0 to 5 matches no case and leaves all three bounds at zero.
            Select Case SoilProfile
                Case SoilClassI
                    _VLow = BinaryResources.GetDouble(2722)
                    _VHigh = BinaryResources.GetDouble(2723)
                    _VMed = BinaryResources.GetDouble(93)
                Case SoilClassII
                    _VLow = BinaryResources.GetDouble(2724)
                    _VHigh = BinaryResources.GetDouble(2725)
                    _VMed = BinaryResources.GetDouble(60)
                Case SoilClassIII
                    _VLow = BinaryResources.GetDouble(2726)
                    _VHigh = BinaryResources.GetDouble(100)
                    _VMed = BinaryResources.GetDouble(101)
                Case SoilClassIV
                    _VLow = BinaryResources.GetDouble(1884)
                    _VHigh = BinaryResources.GetDouble(1615)
                    _VMed = BinaryResources.GetDouble(9)
                Case 0, SoilClassV
                    _VLow = BinaryResources.GetDouble(1028)
                    _VHigh = BinaryResources.GetDouble(111)
                    _VMed = BinaryResources.GetDouble(22)
            End Select
            ' P picks a point on the class's low/mid/high triple, and the result is then divided
            ' by integer resource 45.
            Return CDbl(GeometryHelpers.ReturnValBetweenLowAveHigh(_VLow, _VMed, _VHigh, P) / BinaryResources.GetInt(45))
        End Function
        Public Function Return_Qult(ByRef Factor As Double, ByRef Cs As Double, ByRef PerimeterofGrosssection As Double, ByRef unitGr As ProjectInfoHelper.ProjectInfo2) As Double

            Dim FFactor As Double = BinaryResources.GetDouble(9)
            Dim _VLow As Double = BinaryResources.GetDouble(846)
            Dim _VHigh As Double = BinaryResources.GetDouble(684)
            ' Alpha is perimeter times span, rescaled by resource 310 when the unit system index
            ' exceeds resource 0.
            Dim Alpha As Double = PerimeterofGrosssection * unitGr.Span
            If unitGr.UnitSystem > BinaryResources.GetInt(0) Then
                Alpha *= BinaryResources.GetDouble(310)
            End If
            ' The reduction is resource 9 / Alpha capped at resource 9, so it drops as Alpha
            ' grows. Alpha = 0 gives +Infinity, which the cap turns into resource 9.
            FFactor = Math.Min(BinaryResources.GetDouble(9) / Alpha, BinaryResources.GetDouble(9))
            Return CDbl(GeometryHelpers.ReturnValBetweenLowAveHigh(_VLow, _VHigh, _VHigh, Cs)) * FFactor * Factor
        End Function

        Public Function SoilProfile(ByVal SoilType As Double, ByRef VolWeight As Double, ByRef unitGr As ProjectInfoHelper.ProjectInfo2) As Integer
            ' Working on local copies leaves the caller's ByRef VolWeight unchanged while it is
            ' converted.
            Dim _SoilTypesult As Double = SoilType
            Dim _sigmaVolWeight As Double = VolWeight
            ' Systems other than resource 3 are scaled by the ratio of the current system's
            ' MaterialTable section modulus to the base entry's. The weight gets the resource 240
            ' factor in both branches.
            If unitGr.UnitSystem <> BinaryResources.GetInt(3) Then
                _SoilTypesult *= UnitConversions.MaterialTable(unitGr.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus
                _sigmaVolWeight *= BinaryResources.GetDouble(240) * UnitConversions.MaterialTable(unitGr.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus
            Else
                _sigmaVolWeight *= BinaryResources.GetDouble(240)
            End If
            Return SoilProfiling(_SoilTypesult, _sigmaVolWeight)

        End Function

        Private Function SoilProfiling(ByVal soilValue As Object, ByVal weightValue As Object) As Integer
            ' The parameters are Object, so this comparison is late-bound. The early return skips
            ' any logarithm for a low soil value with a non-positive weight.
            If soilValue <= BinaryResources.GetDouble(2727) And weightValue <= BinaryResources.GetInt(0) Then
                Return BinaryResources.GetInt(0)
            ElseIf Math.Log10(CDbl(weightValue)) - BinaryResources.GetDouble(2728) * Math.Log10(CDbl(soilValue)) > BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetInt(16)
            ElseIf Math.Log10(CDbl(weightValue)) - BinaryResources.GetDouble(2729) * Math.Log10(CDbl(soilValue)) + BinaryResources.GetDouble(2730) > BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetInt(15)
            ElseIf Math.Log10(CDbl(weightValue)) - BinaryResources.GetDouble(2731) * Math.Log10(CDbl(soilValue)) + BinaryResources.GetDouble(2732) > BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetInt(2)
            Else
                Return BinaryResources.GetInt(3)
            End If
        End Function
    End Class
End Module
