Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Computes the design shear capacity of a column section and returns it in the caller's
        ''' units, writing each step to Report. It also reports through its ByRef arguments.
        ''' OverStress and InverseCurve are raised on failing checks, and Message collects failure
        ''' text. CapacityL1 is rewritten from the flag handed to ACI_Vs_COL. Flexual_Sp receives
        ''' the spacing limit chosen on the way, and is zero on paths that choose none. Rebar itself
        ''' is only read; all unit changes go to a copy.
        ''' </summary>
        Public Function ACI_Vu_CIRCOL(ByRef Rebar As SectionModule.ConcreteSection, ByVal Height As Double, ByVal Pu As Double, ByRef CapacityL1 As Boolean,
                               ByRef OverStress As Boolean, ByRef Message As String, ByVal Unit As Integer,
                               ByRef Flexual_Sp As Double,
                      ByRef InverseCurve As Boolean, ByRef Ast_FLEXURE As ConcreteCodeDefaults.ConcreteCode,
                      ByVal P60 As Double, ByRef MomentOverStrength As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Mat As ProjectInfoHelper.ProjectInfo2) As Double
            ' Spacing limit picked in the axial-load branch. It keeps its default of zero on the
            ' overstress path and when the axial-load test is not met, so Flexual_Sp is then zero
            ' too.
            Dim Vs_Vu As Double
            Dim Unit_Convertor As UnitConversions.UnitConversion
            ' Never assigned when the steel overstress test below succeeds, so the function then
            ' returns zero, scaled by the ratio at the end when units are converted.
            Dim VU As Double
            Dim Phi_Vc As Double, Phi_Vs As Double, Av As Double, shi As Double
            Dim Sv As Double = Rebar.ShearSpacingVertical
            Dim c2 As Double, VU_Maximum As Double
            Dim NewRebar As SectionModule.ConcreteSection
            Dim Fyv As Double, Vs As Double, VU_Concrete As Double, V5_21 As Double, Vc As Double

            ' Unit conversion is applied to NewRebar, the copy, so the section the caller passed
            ' keeps its own units and values.
            NewRebar = New SectionModule.ConcreteSection(BinaryResources.GetInt(1)) 'Create new structure similar rebar stucture
            Rebar.Copy(NewRebar) 'copy rebar

            ' Av and Sv are read from Rebar, not from the converted copy, so they get their own
            ' scaling in the block below.
            Av = Rebar.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)
            ' The same test guards the scaling back at the end, and Unit does not change in
            ' between, so Unit_Convertor is always assigned wherever it is used.
            If Unit >= BinaryResources.GetInt(3) Then
                Unit_Convertor = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(Unit - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                NewRebar.ModifyUnits(Unit_Convertor, BinaryResources.GetInt(1) <> 0)
                ' Pu and P60 share one factor while Height, Sv and Av each take the factor of
                ' their own quantity. Using the wrong factor here would mix units inside the
                ' concrete capacity call below.
                Pu *= Unit_Convertor.PoissonRatio
                P60 *= Unit_Convertor.PoissonRatio
                Height *= Unit_Convertor.Moment
                Sv *= Unit_Convertor.Dx
                Av *= Unit_Convertor.CrossSectionArea
            End If
            ' Both strength reduction factors come from the same code setting, so concrete and
            ' steel shear are reduced alike.
            Phi_Vc = Ast_FLEXURE.AllowShear
            Phi_Vs = Ast_FLEXURE.AllowShear
            ' stirrups yield stress
            Fyv = NewRebar.SteelYieldStrength
            ' Capping stirrup yield at a resource constant limits the steel term for very
            ' high-strength bars; the capped value is what reaches ACI_Vs_COL and the report.
            Fyv = Min(Fyv, BinaryResources.GetDouble(98))
            Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62910), TextDecoder.Decode("", 60602), TextDecoder.Decode("", 58946), "", Rebar.ShearRebar.Name, "", CStr(Math.Round(Av, BinaryResources.GetInt(IndexFifteen))), TextDecoder.Decode("", 61526))
            Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60411), CStr(Math.Round(Phi_Vc, BinaryResources.GetInt(2))), "")
            Report.Add_SimpleEqual(TextDecoder.Decode("", 61185), TextDecoder.Decode("", 57613), CStr(Math.Round(Fyv, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57926))
            ' Concrete capacity
            Vc = SlabDesign.Vconc_Cap_Rect(NewRebar, Av, Sv, Height, Pu, P60, MomentOverStrength, BinaryResources.GetInt(0) <> 0)
            ' Vc was built from the converted copy together with the already scaled Av, Sv,
            ' Height, Pu and P60; this product is the reduced concrete share.
            VU_Concrete = Phi_Vc * Vc
            Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 60378), CStr(Math.Round(Phi_Vc, BinaryResources.GetInt(2))), "", CStr(Math.Round(Vc, BinaryResources.GetInt(2))), "", CStr(Math.Round(VU_Concrete, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57609))

            ' c2 is an effective depth: section height less a resource multiple of the centre
            ' coordinate of the bar returned by RStop. The Max two steps down raises it to a fixed
            ' fraction of the height when that is larger, so the depth never falls below that
            ' floor.
            c2 = NewRebar.Height - BinaryResources.GetDouble(DepthDivisor) * NewRebar.RStop(BinaryResources.GetInt(1)).CentreCoord ' Shear force section distance
            Report.Add_TwoParameterSubtract(TextDecoder.Decode("", 60920), TextDecoder.Decode("", 60411), TextDecoder.Decode("", 59111), "", TextDecoder.Decode("", 62438), "", CStr(Math.Round(c2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62172))
            c2 = Max(c2, BinaryResources.GetDouble(155) * NewRebar.Height)
            Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60920), TextDecoder.Decode("", 60411), TextDecoder.Decode("", 58445), "", TextDecoder.Decode("", 62210), "", CStr(Math.Round(c2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61445))
            ' shi is a power of c2 scaled by two resource constants. It serves as the area term in
            ' the steel upper limit and in the floor on required shear.
            shi = BinaryResources.GetDouble(10) * c2 ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)
            Report.Add_SimpleEqual(TextDecoder.Decode("", 58279), TextDecoder.Decode("", 62424), CStr(Math.Round(shi, BinaryResources.GetInt(3))), TextDecoder.Decode("", 61526))

            ' Turns CapacityL1 into a numeric flag for ACI_Vs_COL: minus one when True, read as
            ' one, exceeds the resource integer, otherwise zero. After the call, CapacityL1 is
            ' rebuilt by comparing the flag with the resource constant at index 8.
            Dim CapacityFlag As Double = -CDbl(If(If(CapacityL1, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)), 1, 0))
            Dim Vs_Steel As Double = ACI_Vs_COL(Sv, Av, Fyv, c2, CapacityFlag, Report)
            CapacityL1 = (If(CapacityFlag = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
            ' Vs is the reduced steel shear, already multiplied by the strength factor.
            Vs = Phi_Vs * Vs_Steel
            Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 57754), CStr(Math.Round(Phi_Vs, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 59846), TextDecoder.Decode("", 57754), CStr(Math.Round(Vs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59119))
            ' Upper steel limit from concrete strength and shi. The same constant multiplies the
            ' strength inside the square root and divides the whole product outside it.
            VU_Maximum = BinaryResources.GetDouble(IndexFifteen) * Sqrt(NewRebar.ConcreteStrength * BinaryResources.GetDouble(86)) * shi / BinaryResources.GetDouble(86)
            ' Only its effect on Report matters here; its return value is discarded, so VU_Maximum
            ' above remains the value tested.
            ACI_318_Shear_stress_MaxSteelForce(NewRebar.ConcreteStrength, shi, Report, Mat)
            ' Steel shear beyond a multiple of VU_Maximum marks overstress and skips the capacity
            ' sum entirely.
            If Vs > BinaryResources.GetDouble(DepthDivisor) * VU_Maximum Then
                OverStress = BinaryResources.GetInt(1) <> 0
                Report.Add_SimpleEqual(TextDecoder.Decode("", 58033) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 57754), CStr(Math.Round(Vs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58082))
                Report.Add_SimpleText(TextDecoder.Decode("", 59375))
                Message &= TextDecoder.Decode("", 63319)
            Else
                ' This sum is overwritten in every branch below. Each branch ends with Vs plus
                ' VU_Concrete divided by the resource constant.
                VU = Vs + VU_Concrete
                ' When |Pu| is not above the scaled concrete share, no spacing check runs, and
                ' Vs_Vu and Flexual_Sp stay zero.
                If Abs(Pu) > VU_Concrete / BinaryResources.GetDouble(DepthDivisor) Then
                    Report.Add_SimpleText(TextDecoder.Decode("", 58598) & CStr(Math.Round(Pu, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59990))
                    ' V5_21 is the shear left over after the scaled concrete share, floored at a
                    ' multiple of shi. Its comparison with VU_Maximum then chooses which spacing
                    ' limit applies.
                    V5_21 = Abs(Pu) - VU_Concrete / BinaryResources.GetDouble(DepthDivisor)
                    Report.Add_TwoParameterSubtract(TextDecoder.Decode("", 58311), TextDecoder.Decode("", 63689), TextDecoder.Decode("", 59846), TextDecoder.Decode("", 60033), TextDecoder.Decode("", 57516) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 60378), CStr(Math.Round(V5_21, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59119))
                    V5_21 = Max(V5_21, BinaryResources.GetDouble(69) * shi)
                    Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 59846), TextDecoder.Decode("", 61380), TextDecoder.Decode("", 59846), TextDecoder.Decode("", 63689), TextDecoder.Decode("", 62599), TextDecoder.Decode("", 60378), CStr(Math.Round(V5_21, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59119))
                    If V5_21 < VU_Maximum Then
                        ' For example, if this limit resolves to 250 and Sv is 300, Sv exceeds it,
                        ' so the section is flagged and control jumps past the pass block to LP1.
                        ' With Sv at 200 it goes to LP instead.
                        Vs_Vu = Min(c2 / BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(306)) ' V Sp limit
                        Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 59779), TextDecoder.Decode("", 61826), TextDecoder.Decode("", 61945), "", TextDecoder.Decode("", 59243), "", CStr(Math.Round(Vs_Vu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58460))
                        If Not (Sv > Vs_Vu) Then GoTo LP
                        OverStress = BinaryResources.GetInt(1) <> 0
                        InverseCurve = BinaryResources.GetInt(1) <> 0
                        VU = Vs + VU_Concrete / BinaryResources.GetDouble(DepthDivisor)
                        Message &= TextDecoder.Decode("", 63442)
                        Report.Add_SimpleText(TextDecoder.Decode("", 58325))
                        Report.Add_SimpleText(TextDecoder.Decode("", 59375))
                        GoTo LP1
                    End If
                    ' Reached when V5_21 is at least VU_Maximum; this limit uses a different
                    ' divisor and cap.
                    Vs_Vu = Min(c2 / BinaryResources.GetDouble(IndexFifteen), BinaryResources.GetDouble(95))
                    Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 59779), TextDecoder.Decode("", 61826), TextDecoder.Decode("", 63322), "", TextDecoder.Decode("", 62161), "", CStr(Math.Round(Vs_Vu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58460))
                    If Sv > Vs_Vu Then
                        OverStress = BinaryResources.GetInt(1) <> 0
                        InverseCurve = BinaryResources.GetInt(1) <> 0
                        VU = Vs + VU_Concrete / BinaryResources.GetDouble(DepthDivisor)
                        ' This branch replaces Message instead of appending to it, so any earlier
                        ' text in it is dropped.
                        Message = TextDecoder.Decode("", 60347)
                        Report.Add_SimpleText(TextDecoder.Decode("", 59434))
                        Report.Add_SimpleText(TextDecoder.Decode("", 59375))
                        GoTo LP1
                    End If
' Shared pass exit for both spacing checks; it clears OverStress even if the caller passed it in
' as True.
LP:                 OverStress = BinaryResources.GetInt(0) <> 0
                    VU = Vs + VU_Concrete / BinaryResources.GetDouble(DepthDivisor)
                    Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 58507), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 57754), TextDecoder.Decode("", 57516) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 60378), CStr(Math.Round(VU, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59119))
                Else
                    Report.Add_SimpleText(TextDecoder.Decode("", 58598) & CStr(Math.Round(Pu, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61244))
                    VU = Vs + VU_Concrete / BinaryResources.GetDouble(DepthDivisor)
                    OverStress = BinaryResources.GetInt(0) <> 0
                    Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 58507), TextDecoder.Decode("", 59846), TextDecoder.Decode("", 57754), TextDecoder.Decode("", 59973), TextDecoder.Decode("", 60378), CStr(Math.Round(VU, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59119))
                End If
            End If
' When units were converted, VU and Flexual_Sp are scaled by the ratio of a resource constant to
' the force and length factors used on entry.
LP1:
            Flexual_Sp = Vs_Vu
            If Unit >= BinaryResources.GetInt(3) Then
                VU *= BinaryResources.GetDouble(9) / Unit_Convertor.PoissonRatio
                Flexual_Sp = Flexual_Sp * (BinaryResources.GetDouble(9) / Unit_Convertor.Dx)
                Report.Add_SimpleEqual(TextDecoder.Decode("", 59649), TextDecoder.Decode("", 61826), CStr(Math.Round(Vs_Vu, Mat.Alignment)), Mat.Finish)
                Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59846), TextDecoder.Decode("", 58507), CStr(Math.Round(VU, BinaryResources.GetInt(2))), Mat.Material)
            End If
            ACI_Vu_CIRCOL = VU
        End Function
    End Class
End Module
