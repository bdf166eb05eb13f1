''' <summary>
''' Holds a shared list of code settings and a class of shared routines for a reinforced section:
''' shear resisted by transverse bars, the limited bar stress behind it, concrete shear area,
''' combined material factors, a cracking-based minimum moment and minimum or maximum shear-bar
''' limits. Numeric constants come from indexed BinaryResources lookups and labels from TextDecoder,
''' and most routines append each intermediate step to a FractionBuilder so a formatted derivation
''' grows alongside the number. When OPT.UnitSystem is nonzero, inputs are scaled through
''' UnitConversions into the reference unit set, the formula is evaluated, and the result is scaled
''' back. Return_Vf_LRFD gathers section data and delegates to Return_Vf_LRFD_DET, which may hand
''' off to Vs_COL. MeetsMinFactoredMoment runs through both
''' AASHTO_MinFactoredMoment_FromConcCracking overloads into AASHTO_concrete_fr.
''' </summary>
Module CodeSettings

    ''' <summary>
    ''' Module-level list shared by every caller; no routine here writes to it, because
    ''' SetStandardCodes fills whatever list it is handed.
    ''' </summary>
    Public StandardCodes As New List(Of CodeSetting)

    ''' <summary>
    ''' One named code entry with four factors; the shared routines below never read these instance
    ''' fields.
    ''' </summary>
    Public Class CodeSetting
        Public CodeName As String
        Public FactorCc As Double
        Public FactorB As Double
        Public FactorC As Double
        Public FactorD As Double

        ''' <summary>
        ''' FactorCc uses the same lookup as Return_Cc(True), and FactorB and FactorC use the two
        ''' lookups Return_Ce chooses between, so a fresh entry matches the service, squared and
        ''' unsquared factors.
        ''' </summary>
        Public Sub New()
            FactorCc = BinaryResources.GetDouble(5)
            Me.FactorB = BinaryResources.GetDouble(2)
            Me.FactorC = BinaryResources.GetDouble(155)
            Me.FactorD = BinaryResources.GetDouble(250)
        End Sub

        ''' <summary>
        ''' Clearing first keeps repeated calls from piling up entries; afterwards the caller's list
        ''' holds exactly one entry with constructor defaults and a decoded name.
        ''' </summary>
        Public Shared Sub SetStandardCodes(ByRef ret As List(Of CodeSetting))
            ret.Clear()
            Dim itm As New CodeSetting
            itm.CodeName = TextDecoder.Decode("", 59970)
            ret.Add(itm)

        End Sub

        ''' <summary>
        ''' Reads the provided transverse area with Rc.Return_Asw(ActiveMat) and copies it into the
        ''' As_Required output, takes dv from Rc.Return_Dv(cal_PHI_MAT), and uses the section's own
        ''' shear bar and vertical spacing for the detailed calculation.
        ''' </summary>
        Public Shared Function Return_Vf_LRFD(ByRef Mat As MaterialLibrary.Laminate, ByRef Vu As Double, ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2, ByVal cal_PHI_MAT As Boolean, ByRef Fy As FormulaFormatting.FractionBuilder, ByVal ActiveMat As Boolean, ByRef As_Required As Double) As Double
            Dim As_Provided As Double = Rc.Return_Asw(ActiveMat)
            As_Required = As_Provided
            Dim dv As Double = Rc.Return_Dv(cal_PHI_MAT)
            Return Return_Vf_LRFD_DET(Mat, Vu, Rc, OPT, cal_PHI_MAT, Fy, dv, As_Provided, Rc.ShearRebar, Rc.ShearSpacingVertical)

        End Function

        ''' <summary>
        ''' Builds a limited bar stress in three stages (material stress times Vu, a bend-ratio
        ''' reduction capped at that product, then a modulus-based cap) and turns it into shear as
        ''' area times stress times dv times OPT.Ratio over Sv, or through Vs_COL when the flag is
        ''' set.
        ''' </summary>
        Public Shared Function Return_Vf_LRFD_DET(ByRef Mat As MaterialLibrary.Laminate, ByRef Vu As Double, ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2, cal_PHI_MAT As Boolean,
                                                     ByRef Fy As FormulaFormatting.FractionBuilder,
                                                     ByRef dv As Double, ByRef As_Provided As Double, ByRef R As SlabDesign.Rebar, ByRef Sv As Double) As Double
            Dim Vf As Double
            ' Default ai scales with bar diameter; the Select below may replace it.
            Dim ai As Double = BinaryResources.GetDouble(43) * R.Diameter
            Dim meet_8_5_20_2_8_5_20_3 As Boolean
            Dim fy_, A_temp As Double


            ' VB Case ranges are inclusive, so this branch takes type GetInt(15) or any type from
            ' GetInt(18) through GetInt(18)+GetInt(0). Only this branch assigns the flag; every
            ' other type leaves it at the Boolean default False.
            Select Case Rc.Type
                Case BinaryResources.GetInt(15), BinaryResources.GetInt(18) To BinaryResources.GetInt(18) + BinaryResources.GetInt(0)
                    ' Here ai comes from section height less a multiple of the first top layer's
                    ' centre coordinate and the bar diameter, so it no longer scales with diameter
                    ' alone.
                    ai = BinaryResources.GetDouble(17) * (Rc.Height - BinaryResources.GetDouble(11) * Rc.RStop(1).CentreCoord - R.Diameter)
                    Fy.Add_SimpleEqual(TextDecoder.Decode("", 58466), TextDecoder.Decode("", 60899), TextDecoder.Decode("", 58035) & CStr(Math.Round(ai, OPT.Alignment)), OPT.Finish)
                    meet_8_5_20_2_8_5_20_3 = BinaryResources.GetInt(0) <> 0

                Case Else
                    Fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 58466), TextDecoder.Decode("", 60899), TextDecoder.Decode("", 63132), "", TextDecoder.Decode("", 62356), TextDecoder.Decode("", 60171), CStr(Math.Round(ai, OPT.Alignment)), OPT.Finish)


                    ' Diameter threshold in reference units; for a nonzero unit system it is
                    ' rescaled by the ratio of table entry 1's Dx to the Dx of entry
                    ' UnitSystem−GetInt(0).
                    Dim fSpacing As Double = BinaryResources.GetDouble(9)
                    If OPT.UnitSystem > 0 Then
                        fSpacing = fSpacing * (UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).Dx)
                    End If

                    ' Only bars larger than the threshold switch ai to a different multiple of
                    ' diameter; a bar exactly equal keeps the default.
                    If R.Diameter > fSpacing Then
                        Fy.Add_SimpleText(TextDecoder.Decode("", 59056))

                        ai = BinaryResources.GetDouble(15) * R.Diameter

                        Fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 58466), TextDecoder.Decode("", 60899), TextDecoder.Decode("", 63736), "", TextDecoder.Decode("", 62356), TextDecoder.Decode("", 60171), CStr(Math.Round(ai, OPT.Alignment)), OPT.Finish)

                    End If


            End Select


            ' Material stress is looked up by diameter and multiplied by Vu, which here acts as a
            ' factor on that stress, giving A_temp.
            Dim FRP_u As Double = Mat.GetFy(R.Diameter)
            Fy.Add_SimpleEqual(TextDecoder.Decode("", 58873), TextDecoder.Decode("", 61838), CStr(Math.Round(FRP_u, OPT.Style + BinaryResources.GetInt(0))), OPT.Solvent & TextDecoder.Decode("", 58089))

            Fy.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58275), CStr(Math.Round(Vu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63311))

            A_temp = FRP_u * Vu

            Fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59730), TextDecoder.Decode("", 58873), TextDecoder.Decode("", 61838), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58275), CStr(Math.Round(A_temp, OPT.Style + BinaryResources.GetInt(0))), OPT.Solvent & TextDecoder.Decode("", 61759))


            ' The bracket grows with ai/diameter. Because of the Math.Min that follows, a bracket
            ' of 1.2 leaves fy_ equal to A_temp, while 0.8 gives 0.8·A_temp, so this stage can
            ' only reduce the stress.
            fy_ = ((BinaryResources.GetDouble(69) * ai / R.Diameter) + BinaryResources.GetDouble(5)) * A_temp

            Fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59341), TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59730), TextDecoder.Decode("", 58873), "", CStr(Math.Round(fy_, OPT.Style + BinaryResources.GetInt(0))), OPT.Solvent & TextDecoder.Decode("", 61430))

            fy_ = Math.Min(fy_, A_temp)


            Fy.Add_TwoParameterMinComma(TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59341), TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59341), TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59730), CStr(Math.Round(A_temp, OPT.Style + BinaryResources.GetInt(0))), OPT.Solvent)

            ' Second cap tied to the elastic modulus; the smaller of it and the bend-limited
            ' stress is used for shear.
            Dim FRP_u_max As Double = BinaryResources.GetDouble(2802) * Mat.ElasticModulus
            Fy.Add_SimpleEqual(TextDecoder.Decode("", 58873), TextDecoder.Decode("", 58937), TextDecoder.Decode("", 61318) & CStr(Math.Round(A_temp, OPT.Style + BinaryResources.GetInt(0))), OPT.Solvent & TextDecoder.Decode("", 61804))

            FRP_u_max = Math.Min(FRP_u_max, fy_)

            ' The flag is True only on the first Select branch and only when GetInt(0) is nonzero.
            If meet_8_5_20_2_8_5_20_3 Then
                Vf = Vs_COL(Sv, As_Provided, FRP_u_max, dv, Rc.IsSpiral, Fy, OPT)

            Else
                ' A zero Sv gives Infinity or NaN in Double arithmetic rather than an exception.
                Vf = As_Provided * FRP_u_max * dv * OPT.Ratio / Sv
                Fy.Add_FractionTwoByOne(TextDecoder.Decode("", 58776), TextDecoder.Decode("", 58873), TextDecoder.Decode("", 59755), TextDecoder.Decode("", 58937), "", TextDecoder.Decode("", 58873), TextDecoder.Decode("", 58937), "", TextDecoder.Decode("", 62472), "", "", CStr(Math.Round(Vf, BinaryResources.GetInt(2))), OPT.Material)


            End If
            Return Vf
        End Function


        ''' <summary>
        ''' Returns the same limited stress as Return_Vf_LRFD_DET without writing any output, except
        ''' that phi_mat scales the material stress before the bend reduction. The ai rules and the
        ''' type cases match that method, so the two must be changed together.
        ''' </summary>
        Public Shared Function Return_ffv(ByRef Mat As MaterialLibrary.Laminate, ByRef Q As Double, ByRef R As SlabDesign.Rebar,
                                          ByRef R_ As Double, ByRef Sv As Double, ByRef Fy As FormulaFormatting.FractionBuilder,
                                          ByRef phi_mat As Double, ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ai As Double = BinaryResources.GetDouble(43) * R.Diameter

            Dim ffv As Double
            Select Case Rc.Type
                Case BinaryResources.GetInt(15), BinaryResources.GetInt(18) To BinaryResources.GetInt(18) + BinaryResources.GetInt(0)
                    ai = BinaryResources.GetDouble(17) * (Rc.Height - BinaryResources.GetDouble(11) * Rc.RStop(BinaryResources.GetInt(1)).CentreCoord - R.Diameter)
                Case Else


                    Dim fSpacing As Double = BinaryResources.GetDouble(9)
                    If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                        fSpacing = fSpacing * (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).Dx)
                    End If

                    If R.Diameter > fSpacing Then
                        ai = BinaryResources.GetDouble(15) * R.Diameter
                    End If
            End Select
            ' Applying phi_mat here means both later caps compare against the factored stress.
            Dim FRP_u As Double = Mat.GetFy(R.Diameter) * phi_mat


            Dim A_temp = ((BinaryResources.GetDouble(69) * ai / R.Diameter) + BinaryResources.GetDouble(5)) * FRP_u


            A_temp = Math.Min(A_temp, FRP_u)
            ' Final stress is the smaller of the modulus-based cap and the bend-limited factored
            ' stress.
            FRP_u = Math.Min(BinaryResources.GetDouble(2802) * Mat.ElasticModulus, A_temp)
            ffv = FRP_u

            Return ffv
        End Function

        ''' <summary>
        ''' Two forms selected by comparing IsSpiral with GetDouble(8): a direct product
        ''' Vu·alfa·Sv/dv, or the same product times sin+cos of an angle built from dv and Sv.
        ''' OPT.Ratio scales both.
        ''' </summary>
        Public Shared Function Vs_COL(ByRef dv As Double, ByRef Vu As Double, ByRef alfa As Double, ByRef Sv As Double, ByRef IsSpiral As Double, ByRef Fy_Cs As FormulaFormatting.FractionBuilder, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Vf As Double
            If IsSpiral = BinaryResources.GetDouble(8) Then
                Vf = Vu * alfa * Sv / dv
                Vf = Vf * OPT.Ratio
                Fy_Cs.Add_FractionTwoByOne(TextDecoder.Decode("", 62763), TextDecoder.Decode("", 58844), TextDecoder.Decode("", 63708), TextDecoder.Decode("", 62548), "", TextDecoder.Decode("", 58844), TextDecoder.Decode("", 62548), "", TextDecoder.Decode("", 62828), "", "", CStr(Math.Round(Vf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59179) & OPT.Material & TextDecoder.Decode("", 57629))

            Else
                ' Worked case: if GetDouble(17)·dv/Sv equals 1, alfa_ is π/4 and sin+cos gives
                ' about 1.414, so Vf is about 41% larger than the direct form.
                Dim alfa_ As Double = Math.Atan(BinaryResources.GetDouble(17) * dv / Sv)
                Fy_Cs.Add_TwoParameterFraction(TextDecoder.Decode("", 60899), "", TextDecoder.Decode("", 61483), TextDecoder.Decode("", 62979), TextDecoder.Decode("", 60515), "", CStr(Math.Round(BinaryResources.GetDouble(17) * dv / Sv, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59179))

                ' The angle is shown converted by GetDouble(90)/GetDouble(10) and rounded to two
                ' decimals; the radian value is what enters the formula.
                Fy_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", TextDecoder.Decode("", 63410), CStr(Math.Round(alfa_ * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60985))

                Vf = Vu * alfa * (Math.Sin(alfa_) + Math.Cos(alfa_)) * Sv / dv
                Vf = Vf * OPT.Ratio

                Fy_Cs.Add_FractionTwoByOne(TextDecoder.Decode("", 62763), TextDecoder.Decode("", 58844), TextDecoder.Decode("", 63708), TextDecoder.Decode("", 62548), "", TextDecoder.Decode("", 58844), TextDecoder.Decode("", 62548), "", TextDecoder.Decode("", 62828), TextDecoder.Decode("", 62979), "", CStr(Math.Round(Vf, BinaryResources.GetInt(2))), OPT.Material)


            End If

            Return Vf
        End Function

        ''' <summary>
        ''' Picks a formula by the type's offset from GetInt(15); offsets 0 and 3 use dv or the
        ''' inner dimension, offset 4 uses only height, and any other offset uses web thickness and
        ''' the first top layer's centre coordinate.
        ''' </summary>
        Public Shared Function ReturnConcreteShearArea(ByRef Rc As SectionModule.ConcreteSection, ByRef Is_Service As Boolean, ByRef cal_Phi_Mat As Boolean, ByRef Fy As FormulaFormatting.FractionBuilder, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double


            Dim res As Double
            Dim dv As Double = Rc.Return_Dv(cal_Phi_Mat)
            Select Case Rc.Type - BinaryResources.GetInt(15)
                Case 0
                    res = Rc.Height * dv
                    Fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 62035), TextDecoder.Decode("", 58990), TextDecoder.Decode("", 59774), TextDecoder.Decode("", 60632), TextDecoder.Decode("", 58877), "", CStr(Math.Round(res, OPT.Precision)), OPT.Texture, CStr(Math.Round(dv, BinaryResources.GetInt(2))), CStr(Math.Round(Rc.Height, BinaryResources.GetInt(2))))

                Case 3
                    ' Difference of two powers of height and height less Dinside; when Dinside is
                    ' 0 the terms cancel and the area is 0.
                    res = BinaryResources.GetDouble(10) * ((Rc.Height ^ BinaryResources.GetDouble(11)) - ((Rc.Height - Rc.Dinside) ^ BinaryResources.GetDouble(11))) / BinaryResources.GetDouble(15)
                    Fy.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62035), TextDecoder.Decode("", 58990), "(Ω-" & GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 61375), "", "2/3", CStr(Math.Round(res, OPT.Precision)), OPT.Texture)


                Case 4
                    ' Uses only height and fixed lookups and appends nothing to Fy, so the
                    ' derivation has no line for this type.
                    res = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * Rc.Height * Math.Cos(BinaryResources.GetDouble(1858)) * Rc.Height * Math.Sin(BinaryResources.GetDouble(1858))) * BinaryResources.GetDouble(247)

                Case Else

                    ' The two formulas swap the roles of Height and WebThickness, so Is_Service
                    ' changes which dimension the reinforcement offset is taken from.
                    If Is_Service = False Then
                        res = Rc.WebThickness * (Rc.Height - Rc.RStop(BinaryResources.GetInt(1)).CentreCoord)
                        Fy.Add_ThreeParameterMerge(TextDecoder.Decode("", 62035), TextDecoder.Decode("", 58990), TextDecoder.Decode("", 58225), "", "", "", TextDecoder.Decode("", 58667), TextDecoder.Decode("", 61039), "", "", TextDecoder.Decode("", 59363), TextDecoder.Decode("", 60303), "", "", "(", CStr(Math.Round(res, OPT.Precision)), OPT.Texture)

                    Else
                        res = Rc.Height * (Rc.WebThickness - BinaryResources.GetDouble(11) * Rc.RStop(BinaryResources.GetInt(1)).CentreCoord)

                        Fy.Add_ThreeParameterMerge(TextDecoder.Decode("", 62035), TextDecoder.Decode("", 58990), TextDecoder.Decode("", 61039), "", "", "", TextDecoder.Decode("", 58667), TextDecoder.Decode("", 58225), "", "", TextDecoder.Decode("", 59363), TextDecoder.Decode("", 60303), "", "", "(", CStr(Math.Round(res, OPT.Precision)), OPT.Texture)

                    End If

            End Select


            Return res

        End Function

        ''' <summary>
        ''' Treats the set as service unless its first load case is explicitly non-service; only
        ''' Cases(1) is checked.
        ''' </summary>
        Public Shared Function Return_PHI_MAT(ByRef Ld As SoilCodeDefaults.SoilCodeSet, ByRef IsSquared As Boolean) As Double

            Dim IsService As Boolean = True
            If Ld.Cases(1).IsService = False Then
                IsService = False
            End If

            Return Return_PHI_MAT(IsService, IsSquared)

        End Function

        ''' <summary>
        ''' Combined factor is Return_Cc(IsService) times Return_Ce(IsSquared), so four combinations
        ''' come from two lookups per side.
        ''' </summary>
        Public Shared Function Return_PHI_MAT(ByRef IsService As Boolean,
                                              ByRef IsSquared As Boolean) As Double
            Dim e As Double


            e = Return_Ce(IsSquared)


            Return Return_Cc(IsService) * e

        End Function

        Public Shared Function Return_Ce(ByRef IsSquared As Boolean) As Double
            If IsSquared = True Then
                Return BinaryResources.GetDouble(2)
            Else
                Return BinaryResources.GetDouble(155)
            End If

        End Function

        Public Shared Function Return_Cc(ByRef IsService As Boolean) As Double
            If IsService = True Then
                Return BinaryResources.GetDouble(5)
            Else
                Return BinaryResources.GetDouble(9)
            End If

        End Function

        ''' <summary>
        ''' Converts strength and unit weight into reference units, computes a clamped weight
        ''' factor, takes a constant times that factor times √Fc, and converts the result back with
        ''' the inverse of the first density ratio. A negative Fc gives NaN from Math.Sqrt.
        ''' </summary>
        Public Shared Function AASHTO_concrete_fr(ByRef ei As Double, ByRef RealWeight As Double, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim LcnWeight As Double = RealWeight
            Dim Fc As Double = ei

            Dim LambeC As Double = BinaryResources.GetDouble(9)

            If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                Fc = Fc * (UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor)
                LcnWeight = LcnWeight * (UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).L) / (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L)
            End If

            ' Min is applied before Max, so if the bounds ever cross, the GetDouble(234) bound
            ' decides the result.
            LambeC = Math.Max(Math.Min((BinaryResources.GetDouble(245) * LcnWeight), BinaryResources.GetDouble(9)), BinaryResources.GetDouble(234))


            Dim ret As Double = (BinaryResources.GetDouble(709) * LambeC * Math.Sqrt(Fc))

            If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                ret = ret * (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(OPT.UnitSystem - BinaryResources.GetInt(0)).DensityFactor)
            End If

            Return ret

        End Function

        ''' <summary>
        ''' With no As clause the function returns Object, which holds the Double from the overload.
        ''' The same section modulus goes in as both Sxx and sxx_e, so the ratio inside the
        ''' subtracted term is 1, and Phi_Mat becomes eSxx.
        ''' </summary>
        Public Shared Function AASHTO_MinFactoredMoment_FromConcCracking(ByRef mtr() As MaterialRoutines.Material, ByRef Section As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2, Optional ByVal Phi_Mat As Double = 0.0#)
            Dim RealWeight As Double = mtr(Section.ConcMatIndex).UnitWeight
            Dim Fc As Double = mtr(Section.ConcMatIndex).CompressiveStrength

            Dim sx As Double = Section.Return_Sxx(True, OPT)

            Return AASHTO_MinFactoredMoment_FromConcCracking(Fc, RealWeight, OPT, sx, sx, Phi_Mat)


        End Function


        Public Shared Function AASHTO_MinFactoredMoment_FromConcCracking(ByRef Fc As Double, ByRef RealWeight As Double,
                                                                         ByRef OPT As ProjectInfoHelper.ProjectInfo2,
                                                                         ByRef Sxx As Double, ByRef sxx_e As Double,
                                                                         ByRef eSxx As Double) As Double
            Dim fr As Double = AASHTO_concrete_fr(Fc, RealWeight, OPT)
            ' A constant times fr, Sxx, OPT.Spacing and OPT.Span, less eSxx times (Sxx/sxx_e −
            ' GetDouble(9)); a zero sxx_e makes the ratio Infinity or NaN.
            Return BinaryResources.GetDouble(230) * fr * Sxx * OPT.Spacing * OPT.Span - eSxx * (Sxx / sxx_e - BinaryResources.GetDouble(9))


        End Function

        Public Shared Function MeetsMinFactoredMoment(ByRef Section As SectionModule.ConcreteSection, ByRef Bm As WallAnalysis.WallSolver, ByRef ComboIndex As Integer, ByRef OPT As ProjectInfoHelper.ProjectInfo2, ByRef mtr() As MaterialRoutines.Material) As Boolean
            ' The threshold uses GetDouble(8) as the subtracted factor and is converted from the
            ' Object result to Double.
            Dim PHIMn As Double = AASHTO_MinFactoredMoment_FromConcCracking(mtr, Section, OPT, BinaryResources.GetDouble(8))

            ' Stations run from 1 to GetNd; if GetNd is below 1 the loop is skipped and the result
            ' is False.
            For t As Integer = 1 To Bm.GetNd

                If Bm.RES.Excluded(t, ComboIndex) = True Then Continue For

                ' Returns True at the first non-excluded station whose positive or negative
                ' capacity magnitude is below the threshold; False means every checked station
                ' reached it.
                If Math.Abs(Bm.RES.CapacityPositive(t, ComboIndex)) < PHIMn Then Return True
                If Math.Abs(Bm.RES.CapacityNegative(t, ComboIndex)) < PHIMn Then Return True

            Next

            Return False

        End Function

        ''' <summary>
        ''' Factored bar stress uses the non-service factor for the given IsSquared, and both it and
        ''' the modulus are converted to reference units before the ratio.
        ''' </summary>
        Public Shared Function MinShringageReinf(ByRef Fy_Cs As MaterialLibrary.Laminate,
                                                 ByRef R As SlabDesign.Rebar, ByRef IsSquared As Boolean,
                                                 ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fy_ As Double = Fy_Cs.GetFy(R.Diameter)
            Dim phi_mr As Double = Return_PHI_MAT(False, IsSquared) * fy_
            Dim Es As Double = Fy_Cs.ElasticModulus


            ' Converts for any nonzero unit system, negatives included, unlike the > 0 tests used
            ' elsewhere here.
            If OPT.UnitSystem <> BinaryResources.GetInt(0) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(OPT.UnitSystem, 0)
                phi_mr = phi_mr * uc.DensityFactor
                Es = Es * uc.DensityFactor

            End If


            ' GetDouble(2965)/(Es·phi_mr) is held between a floor of GetDouble(2966) and a ceiling
            ' of GetDouble(46); a zero product gives Infinity, which the ceiling then caps.
            Return Math.Min(Math.Max(BinaryResources.GetDouble(2965) / (Es * phi_mr), BinaryResources.GetDouble(2966)), BinaryResources.GetDouble(46))

        End Function

        ''' <summary>
        ''' Req is always overwritten with the required size; a bar exactly equal to Req fails,
        ''' since only a strictly larger diameter passes.
        ''' </summary>
        Public Shared Function MeetsMinShearReinfSize(ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2, ByRef Req As Double) As Boolean
            Req = MinShearReinfSize(Rc, OPT)

            If Rc.ShearRebar.Diameter <= Req Then
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Picks one of two sizes by comparing height with a limit; all three values are in
        ''' reference units and are converted together.
        ''' </summary>
        Public Shared Function MinShearReinfSize(ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim limite As Double = BinaryResources.GetDouble(306)
            Dim less_limite As Double = BinaryResources.GetDouble(1)
            Dim greater_limite As Double = BinaryResources.GetDouble(491)
            If OPT.UnitSystem > BinaryResources.GetInt(0) Then


                Dim uc = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), OPT.UnitSystem)
                limite = limite * uc.Dx
                less_limite = less_limite * uc.Dx
                ' Rounding to GetInt(17) places applies only to the two returned sizes, not to the
                ' height limit.
                less_limite = Math.Round(less_limite, BinaryResources.GetInt(17))
                greater_limite = greater_limite * uc.Dx
                greater_limite = Math.Round(greater_limite, BinaryResources.GetInt(17))

            End If

            ' Strict comparison: a height equal to the limit gets the greater size.
            If Rc.Height < limite Then
                MinShearReinfSize = less_limite
            Else
                MinShearReinfSize = greater_limite

            End If


        End Function

        ''' <summary>
        ''' Clear spacing is the bar diameter plus a fixed base, with only the base converted.
        ''' </summary>
        Public Shared Function MinShearReinSpacing(ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double

            MinShearReinSpacing = BinaryResources.GetDouble(9)
            If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), OPT.UnitSystem)
                MinShearReinSpacing = MinShearReinSpacing * uc.Dx
            End If

            MinShearReinSpacing = Rc.ShearRebar.Diameter + MinShearReinSpacing
        End Function

        ''' <summary>
        ''' Width defaults to flange width and is replaced by web thickness or height for the listed
        ''' type offsets from GetInt(0); the larger of a √Fc term and a fixed term, both times bw·Sv
        ''' over the factored bar stress, is returned.
        ''' </summary>
        Public Shared Function MinShearReinfArea(ByRef Rc As SectionModule.ConcreteSection,
                                                 ByRef Fy_Cs As MaterialLibrary.Laminate, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim bw As Double = Rc.FlangeWidth

            Select Case Rc.Type - BinaryResources.GetInt(0)
                Case 0, 1
                    bw = Rc.WebThickness
                Case 3, 6, 7
                    bw = Rc.Height
            End Select


            Dim Fc As Double = Rc.ConcreteStrength
            Dim Sv As Double = Rc.ShearSpacingVertical
            Dim phi_mat As Double = Return_PHI_MAT(False, False) * Fy_Cs.GetFy(Rc.ShearRebar.Diameter)

            ' Strength, factored stress, spacing and width are all put into reference units so the
            ' constants apply; the area is converted back afterwards with CrossSectionArea.
            If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(OPT.UnitSystem, 0)
                Fc = Fc * uc.DensityFactor
                phi_mat = phi_mat * uc.DensityFactor
                Sv = Sv * uc.Dx
                bw = bw * uc.Dx
            End If

            ' A factored bar stress of zero gives Infinity for both terms, and Math.Max then
            ' returns Infinity.
            Dim r1 As Double = BinaryResources.GetDouble(709) * Math.Sqrt(Fc) * bw * Sv / phi_mat
            Dim r2 As Double = BinaryResources.GetDouble(69) * bw * Sv / phi_mat

            Dim ret As Double = Math.Max(r1, r2)

            If OPT.UnitSystem <> BinaryResources.GetInt(0) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(0, OPT.UnitSystem)
                ret = ret * uc.CrossSectionArea
            End If

            Return ret
        End Function


        ''' <summary>
        ''' The first limit starts at height and, for offsets 0, 2 and 5, shrinks to the smallest of
        ''' height, web and flange thickness; the second is a fixed length that spiral sections of
        ''' offsets 3, 6 and 7 replace.
        ''' </summary>
        Public Shared Function MaxShearReinfSpacing(ByRef Rc As SectionModule.ConcreteSection, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double

            Dim r1 As Double = Rc.Height
            Dim r2 As Double = BinaryResources.GetDouble(95)
            Dim dv As Double = Rc.Return_Dv(False) / BinaryResources.GetDouble(15)
            Select Case Rc.Type - BinaryResources.GetInt(0)
                Case 0, 2, 5

                    r1 = Math.Min(r1, Rc.WebThickness)
                    r1 = Math.Min(r1, Rc.FlangeThickness)

                Case 3, 6, 7

                    If Rc.IsSpiral Then
                        r2 = BinaryResources.GetDouble(92)
                        Dim s As Double = Rc.RStop(1).Bar.Diameter

                    End If


            End Select

            ' Only the fixed limit r2 is converted; r1 already comes from section dimensions.
            If OPT.UnitSystem > BinaryResources.GetInt(0) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(0, OPT.UnitSystem)
                r2 = r2 * uc.Dx
            End If

            ' The outer Min repeats r1, so the result equals the smaller of r1 and r2.
            Return Math.Min(Math.Min(r1, r2), r1)
        End Function

    End Class

End Module
