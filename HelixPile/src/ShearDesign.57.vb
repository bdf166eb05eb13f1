Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Computes the shear capacity of a rectangular slab section and writes each step into the
        ''' report builder v. The concrete share vc comes from the CSA slab stress formula and is
        ''' turned into the force Vcr by ACI_Return_PHI_Vc using the shear area Bv. Steel is added
        ''' only when Vs exceeds the resource value at index 8. The result is returned boxed as
        ''' Object, so callers must convert it.
        ''' </summary>
        Public Function CSA_Vcap_Rect_Slab(ByRef r As SectionModule.ConcreteSection, ByRef t As ConcreteCodeDefaults.ConcreteCode, ByRef v As FormulaFormatting.FractionBuilder, ByRef RectReinf As Boolean, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef pk As BeamLoadFunctions.BeamLoad) As Object

            Dim tv = r.Height / BinaryResources.GetDouble(DepthDivisor)

            ' dbBotLayer is the section height minus the centroid of the first bar of the chosen
            ' layer. RectReinf False uses the top layer RStop, True uses the bottom layer RSbot.
            ' For example, a height of 250 with a centroid of 40 gives 210.
            Dim dbBotLayer As Double
            If RectReinf = False Then
                dbBotLayer = r.Height - r.RStop(BinaryResources.GetInt(1)).CentreCoord
            Else
                dbBotLayer = r.Height - r.RSbot(BinaryResources.GetInt(1)).CentreCoord
            End If


            ''' --------------------------------------------- CONCRETE
            Dim pw = r.Return_ACI_pw(dbBotLayer)

            Dim d = r.ShearSpacingHorizontal

            ' Bv is the shear area shared by the minimum-steel check and the conversion of the
            ' stress vc into the force Vcr.
            Dim Bv As Double = ACI_ReturnConcreteShearArea(r, BinaryResources.GetInt(0) <> 0, v, RectReinf, s)


            Dim br = r.WebThickness
            Dim reinf As String

            Dim Asr_Reinf As Double = Return_Asw(r, reinf, s, v)


            Dim Vs As Double = ACI_Shear_ResistanceSteel(t.AllowShear, Asr_Reinf, r.SteelYieldStrength, d, dbBotLayer, v, s)


            ' Av_min is needed twice: first as an input to the slab vc formula, then in the final
            ' check that compares the provided steel Asr_Reinf against it.
            Dim Av_min As Double = CSA_23_2019_AvMin(r.ConcreteStrength, v, Bv, t, r.ShearSpacingVertical, r.SteelYieldStrength, dbBotLayer, br, s)


            Dim conPS = r.PrestressType


            Dim LinearInterpolationComposite As Boolean = BinaryResources.GetInt(1) <> 0



            Dim vc = 0.0#

            ' vc depends on Asr_Reinf, Av_min and the axial force pk.AxialForce, so those values
            ' must be ready before this call.
            vc = CSA_23_2019_Shear_stress_vc_Slab(r.ConcreteStrength, v, Asr_Reinf, Av_min, pk.AxialForce, r.Area, pw, dbBotLayer, s)

            Dim Vcr As Double = ACI_Return_PHI_Vc(Bv, t.AllowShear, vc, v, s)


            ''''-----------------------------------------------------REINFORCEMENT STEEL
            Asr_Reinf = Return_Asw(r, reinf, s, v)


            Vs = ACI_Shear_ResistanceSteel(t.AllowShear, Asr_Reinf, r.SteelYieldStrength, d, dbBotLayer, v, s)


            ' -------------------------------------------------------- Maximum Concrete Shear


            Dim vci As Double
            Dim Vt As Double

            ' The steel branch adds the steel force to the concrete force and caps the sum; the
            ' other branch keeps the concrete force Vcr alone.
            If Vs > BinaryResources.GetDouble(8) Then

                v.Add_SimpleText(TextDecoder.Decode("", 58982))

                Dim conPS_2 = r.PrestressType
                Dim LinearInterpolationComposite_2 As Boolean = BinaryResources.GetInt(1) <> 0

                vci = ACI_318_Shear_stress_vc_times_Factor(r.ConcreteStrength, v, s, BinaryResources.GetDouble(93), TextDecoder.Decode("", 63554))

                ' Vci_2 multiplies the shear area by the stress, the strength factor and s.Ratio.
                ' For example, Bv 1000, vci 0.5, AllowShear 0.65 and Ratio 1 give 325.
                Dim Vci_2 As Double = Bv * vci * t.AllowShear * s.Ratio

                v.Add_TwoParameterMultiply(TextDecoder.Decode("", 60578), TextDecoder.Decode("", 58218), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61711), TextDecoder.Decode("", 63294), TextDecoder.Decode("", 63175), TextDecoder.Decode("", 59610), CStr(Math.Round(Vci_2, BinaryResources.GetInt(3))), s.Material)

                Dim Vcii = vc + Vci_2


                v.Add_TwoParameterAdd(TextDecoder.Decode("", 60578), TextDecoder.Decode("", 57397), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60578), TextDecoder.Decode("", 63294), TextDecoder.Decode("", 60578), TextDecoder.Decode("", 58218), CStr(Math.Round(Vcii, s.Style + BinaryResources.GetInt(0))), s.Material)


                ' The combined capacity Vs + Vcr is capped at Vcii. For example, Vs 400 and Vcr
                ' 300 give 700, which drops to Vcii if Vcii is 650.
                Vt = Vs + Vcr

                v.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60578), TextDecoder.Decode("", 59652), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61907), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 63294), CStr(Math.Round(Vt, s.Style)), s.Material)

                If Vt > Vcii Then

                    v.Add_SimpleEqual(TextDecoder.Decode("", 62964), TextDecoder.Decode("", 57397), CStr(Math.Round(Vcii, s.Style)), s.Material)

                    Vt = Vcii

                End If

                Call ACI_MaxShearReinforcementStrength(Vcr, t.AllowShear, v, s)

                ' When the applied shear exceeds a multiple of Vcr while the provided steel is
                ' below Av_min, the capacity is replaced outright by the resource value at index
                ' 8. This overrides the capped sum.
                If Math.Abs(pk.ShearX) > BinaryResources.GetDouble(IndexSeventeen) * Vcr AndAlso Asr_Reinf < Av_min Then

                    v.Add_SimpleText(TextDecoder.Decode("", 59652))

                    Vt = BinaryResources.GetDouble(8)

                End If


            Else

                Vt = Vcr

            End If

            ' This final total line is written for both branches, after any cap or replacement has
            ' been applied.
            v.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60578), TextDecoder.Decode("", 59652), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61907), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 63294), CStr(Math.Round(Vt, s.Style)), s.Material)

            Return Vt

        End Function

    End Class

End Module
