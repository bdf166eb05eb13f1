Imports OpenTK
Imports System.Math

Imports CBIOS.NET

Partial Module ShearDesign

    Partial Public Class ShearCalculator

        'ACI318 Section And Reinforcement Functions
        Public Function RECT_Simple_RebarStress(ByRef sec As SectionModule.ConcreteSection, ByRef fc As MaterialRoutines.Material, ByRef Stl As MaterialRoutines.Material, ByRef D As ProjectInfoHelper.ProjectInfo2, ByRef Asxx As Double, ByRef fy As Double, ByVal isTop As Double, Optional ByRef CoeWCircle As Double = 1) As Double
            ' Modular ratio: the steel modulus over the concrete modulus, with the concrete
            ' modulus scaled by CoeWCircle; the default of 1 leaves the plain ratio, e.g. Es
            ' 200000 and Ec 25000 give Esh 8. The same Esh is passed to every section routine
            ' below, so they all work on one transformed section.
            Dim Esh As Double = Stl.ElasticModulus / (fc.ElasticModulus * CoeWCircle)
            Dim IGxx As Double, Xcg As Double
            ' RECT_IgrossXX returns the transformed gross inertia and also fills Xcg and IGxx
            ' through its ByRef arguments. Both are read below (Xcg for the fibre distance, IGxx
            ' as the divisor of fe), so this call has to come before them.
            Dim Ixx As Double = sec.RECT_IgrossXX(Esh, Xcg, IGxx)

            ' fctm is taken from the concrete compressive strength and the project record D, and
            ' is passed to both cracking-moment calls below.
            Dim fctm As Double = ACI_318_fctm(fc.CompressiveStrength, D)
            ' Ht is the distance from the centroid to the extreme fibre: Height − Xcg for the
            ' bottom face, or Xcg itself when isTop is set. isTop is a Double, so any nonzero
            ' value counts as True. With Height 600 and Xcg 280, Ht is 320 for the bottom and 280
            ' for the top.
            Dim Ht As Double = sec.Height - Xcg
            If isTop Then Ht = Xcg
            ' McrackingRECT runs twice with the same fctm, Ixx, IGxx and Ht: first with the
            ' GetDouble(8) value in the area position, then with Asxx. Neither result is assigned
            ' here, so only changes the calls make to sec carry forward.
            sec.McrackingRECT(fctm, Ixx, D, BinaryResources.GetDouble(8), IGxx, Ht)
            sec.McrackingRECT(fctm, Ixx, D, Asxx, IGxx, Ht)

            Dim Xc As Double
            ' Neutral-axis depth of the cracked section for the chosen face. The cracked inertia
            ' and the steel stress below both take this Xc, so it must be found first.
            Xc = sec.FindNeutralAxisRectSimpleDepth(Esh, isTop)

            Dim Icr As Double
            Icr = sec.RECT_IcrackXXSimple(Esh, isTop, Xc)

            Dim fst As Double
            ' Abs makes the steel stress depend only on the magnitude of fy scaled by D.Scale, so
            ' the sign of the passed value does not matter for either face.
            fst = sec.RECT_fsReinforcementSimple(Esh, Math.Abs(fy * D.Scale), isTop, Xc)

            ' fe keeps the GetDouble(8) value unless Asxx differs from it. Otherwise fe is Asxx
            ' times the modular ratio (steel modulus over CoeWCircle-scaled concrete modulus)
            ' divided by IGxx. The returned stress is fst reduced by fe.
            Dim fe As Double = BinaryResources.GetDouble(8)
            If Asxx <> BinaryResources.GetDouble(8) Then fe = Asxx * Stl.ElasticModulus / (fc.ElasticModulus * CoeWCircle * IGxx)
            Return fst - fe
        End Function


        ''' <summary>
        ''' Arguments are positional, so callers must match this order: Hc, report builder, bw, h,
        ''' Ec, tTensionZone, Av0, fw, project record, Nu, fPc. Which branch runs depends on whether
        ''' Ec, after scaling, equals GetDouble(8).
        ''' </summary>
        Public Function AREMA_2015_Shear_stress_vc(ByRef Hc As Double, ByRef fc As FormulaFormatting.FractionBuilder, ByRef bw As Double, ByRef h As Double _
                                                , ByRef Ec As Double, ByRef tTensionZone As Double _
                                                , ByRef Av0 As Double, ByRef fw As Double, ByRef D As ProjectInfoHelper.ProjectInfo2 _
                                                , ByRef Nu As Double, ByRef fPc As Double) As Double
            ' Working copies keep the caller's ByRef variables unchanged. fPc is the exception: it
            ' is scaled in place, so the caller's variable ends up holding the converted and
            ' GetDouble(86)-scaled value.
            Dim nHc As Double = Hc

            Dim nEc As Double = Ec
            Dim nTTensionZone As Double = tTensionZone
            Dim nfw As Double = fw
            Dim mMu As Double = Nu

            ' When UnitSystem is above GetInt(0), each input is multiplied by the ratio of the
            ' MaterialTable entry for UnitSystem − GetInt(0) to the entry at GetInt(1). A
            ' different table property is used per quantity (d, SectionModulus, CrossSectionArea,
            ' D, M).
            If D.UnitSystem > BinaryResources.GetInt(0) Then
                nHc *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
                nEc *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                fPc *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                nTTensionZone *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea
                nfw *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D
                mMu *= UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).M / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).M
            End If

            ' The GetDouble(86) factor is applied after unit conversion to nEc, nHc, mMu and fPc
            ' only; nTTensionZone and nfw keep their converted values.
            nEc *= BinaryResources.GetDouble(86)
            nHc *= BinaryResources.GetDouble(86)
            mMu *= BinaryResources.GetDouble(86)
            fPc *= BinaryResources.GetDouble(86)

            ' fc is the report builder here. Each Add_ call only appends a formatted line, and the
            ' rounding applies to the printed text, not to the values used.
            fc.Add_SimpleEqual(TextDecoder.Decode("", 59026), TextDecoder.Decode("", 57739), CStr(Math.Round(nHc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62504))
            Dim rvc As Double

            fc.Add_TwoParameterFraction(TextDecoder.Decode("", 61502), TextDecoder.Decode("", 63304), TextDecoder.Decode("", 62224), TextDecoder.Decode("", 58237), TextDecoder.Decode("", 61507), TextDecoder.Decode("", 60452), CStr(Math.Round(nEc / (BinaryResources.GetDouble(92) * nTTensionZone), BinaryResources.GetInt(3))), TextDecoder.Decode("", 62544))
            Dim v As Double
            Dim vMax As Double
            ' Two formulas follow. When nEc equals GetDouble(8), vMax is GetDouble(315)·√nHc and v
            ' adds a term in Av0·rvc to GetDouble(1014)·√nHc. Otherwise vMax is
            ' GetDouble(IndexFifteen)·√nHc and v grows with nEc/nTTensionZone.
            If nEc = BinaryResources.GetDouble(8) Then
                vMax = BinaryResources.GetDouble(315) * Math.Sqrt(nHc)
                fc.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62932), TextDecoder.Decode("", 63039), TextDecoder.Decode("", 62118), "", TextDecoder.Decode("", 61502), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 60281), CStr(Math.Round(vMax, BinaryResources.GetInt(3))), TextDecoder.Decode("", 61160))
                ' rvc starts at GetDouble(9). It is recomputed only when the raw Nu differs from
                ' GetDouble(8), as |fPc·nfw/(mMu·GetDouble(95))|, and Math.Min keeps it no higher
                ' than its starting value.
                rvc = BinaryResources.GetDouble(9)
                If Nu <> BinaryResources.GetDouble(8) Then

                    rvc = Math.Abs(fPc * nfw / (mMu * BinaryResources.GetDouble(95)))
                    rvc = Math.Min(rvc, BinaryResources.GetDouble(9))

                    fc.Add_FractionTwoByOne(TextDecoder.Decode("", 57853), TextDecoder.Decode("", 58751), TextDecoder.Decode("", 59695), TextDecoder.Decode("", 58237), "", TextDecoder.Decode("", 61326), "", "", TextDecoder.Decode("", 57676), TextDecoder.Decode("", 58237), "", CStr(Math.Round(rvc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58963))

                End If

                v = BinaryResources.GetDouble(1014) * Math.Sqrt(nHc) + BinaryResources.GetDouble(1882) * Av0 * rvc
                fc.Add_ThreeParameterMerge(TextDecoder.Decode("", 60758), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 62602), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 60281), TextDecoder.Decode("", 60650), "", TextDecoder.Decode("", 63468), TextDecoder.Decode("", 62576), "", "", TextDecoder.Decode("", 57853), TextDecoder.Decode("", 58751), "", "", CStr(Math.Round(v, BinaryResources.GetInt(3))), TextDecoder.Decode("", 61964))
            Else
                vMax = BinaryResources.GetDouble(IndexFifteen) * Math.Sqrt(nHc)
                fc.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62932), TextDecoder.Decode("", 63039), TextDecoder.Decode("", 61075), "", TextDecoder.Decode("", 61502), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 60281), CStr(Math.Round(vMax, BinaryResources.GetInt(3))), TextDecoder.Decode("", 61160))

                v = BinaryResources.GetDouble(DepthDivisor) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(454) * nEc / nTTensionZone) * Math.Sqrt(nHc)
                fc.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62932), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 62231), "", TextDecoder.Decode("", 61502), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 60281), CStr(Math.Round(v, BinaryResources.GetInt(3))), TextDecoder.Decode("", 58134))
            End If
            ' Both branches share this cap, so the stress never exceeds the vMax of the branch
            ' taken.
            v = Math.Min(v, vMax)
            fc.Add_TwoParameterMinComma(TextDecoder.Decode("", 60758), TextDecoder.Decode("", 57739), TextDecoder.Decode("", 60758), TextDecoder.Decode("", 60605), TextDecoder.Decode("", 60758), TextDecoder.Decode("", 63490), CStr(Math.Round(v, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62504))
            ' After the GetDouble(240) factor, Math.Max keeps the result no lower than
            ' GetDouble(8).
            v *= BinaryResources.GetDouble(240)
            v = Math.Max(v, BinaryResources.GetDouble(8))

            ' Converts back by the inverse of the d ratio used at the start, dividing the base
            ' entry by the project's entry. This runs whatever the unit system is.
            v *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d / UnitConversions.MaterialTable(D.UnitSystem - BinaryResources.GetInt(0)).d
            fc.Add_SimpleEqual(TextDecoder.Decode("", 62704), TextDecoder.Decode("", 60605), CStr(Math.Round(v, D.Style)), D.Solvent)
            Return v
        End Function


        ''' <summary>
        ''' ft scales with the ratio bo/dEff: bo 2000 and dEff 500 give four times GetDouble(93). A
        ''' zero dEff gives Infinity or NaN under Double division rather than an exception.
        ''' </summary>
        Public Function AREMA_2015_MaxShearReinforcementStrength(ByRef bo As Double, ByRef dEff As Double, ByRef fc As FormulaFormatting.FractionBuilder, ByRef D As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ft As Double = BinaryResources.GetDouble(93) * bo / dEff
            fc.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60388), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 62221) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60862), TextDecoder.Decode("", 57388), "", GeometryHelpers.ConfigTextTwo, "", "", CStr(Math.Round(ft, D.Style)), D.Material & TextDecoder.Decode("", 61086))
            Return ft
        End Function

    End Class
End Module
