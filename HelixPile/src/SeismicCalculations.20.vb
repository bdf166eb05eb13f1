Partial Friend Module SeismicCalculations
    Partial Public Class FlowFormulas
        ''' <summary>
        ''' Возвращает Кажущуюся сейсмическую скорость Сp
        ''' </summary>
        ''' <param name="myLayer"></param>
        ''' <param name="LoadOption">LoadOption=0 => Weak, LoadOption =1 => Strong</param>
        ''' <returns></returns>
        ''' <remarks>LoadSeisWave=0 when Weak, else Strong</remarks>
        Public Shared Function Cp_apparentVelocity(ByRef myLayer As EarthPressure.SoilLayer2,
                                                   ByRef myProject As ProjectInfoHelper.ProjectInfo2,
                                                   ByVal LoadSeisWave As Boolean,
                                                   ByRef LoadOption As Boolean,
                                                   ByRef StrongSubOption As Double,
                                                   ByRef WeakSubOption As Double) As Double
            'добавил сюда инфу о слабом сильном и тд, СТБ 2098-2011 Таблица Д.1, табл Д.2, и Д.3

            'получение модуля деформации
            'слабое воздействие, выбираем Eoed
            'сильное - Е50
            Dim E50Modul As Double
            ' ElasticModulus is the default and is replaced only when LoadOption is True, so the
            ' weak and strong sub-options are ignored otherwise.
            E50Modul = myLayer.ElasticModulus
            If LoadOption Then
                ' GetEatSVE takes the weak sub-option first and the strong one second, the reverse
                ' of this function's parameter order; keep that order when editing either side.
                E50Modul = myLayer.GetEatSVE(WeakSubOption, StrongSubOption)
            End If
            'Удельный вес, Vp
            Dim RoParamLayer As Double
            ' Total unit weight is the default, and LoadSeisWave True switches to dry unit weight.
            RoParamLayer = myLayer.UnitWeightTotal
            'Удельный вес, Vsp
            If LoadSeisWave Then RoParamLayer = myLayer.UnitWeightDry

            'перевод единиц измерения модуля деформаци из Т/м2 в -> КПа
            'Удельный вес из Т/м3 в кг/м3
            Dim ConvertorObj As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(myProject.UnitSystem, BinaryResources.GetInt(3))

            ' Each factor comes from the converter for the project's unit system, so modulus and
            ' unit weight must each get the factor for their own quantity or the velocity units
            ' drift.
            E50Modul *= ConvertorObj.E
            RoParamLayer *= ConvertorObj.Gravity

            'Перевод из * Т/м3 в кг/м3 и 
            E50Modul *= BinaryResources.GetDouble(86)
            RoParamLayer *= BinaryResources.GetDouble(20)

            'определение Cp для каждого слоя (по нему же определение и Cs)
            'Parameters: E50Modul - КПа , RoParamLayer - кг/м3, Poisson - безразмерн
            Cp_apparentVelocity = Cp_apparentVelocity(E50Modul, RoParamLayer, myLayer.PoissonRatio)

            ' Only the unit system matching GetInt(0) gets this final scale, and any other system
            ' returns the value as computed; Cs_apparentVelocity applies the same scale, so keep
            ' both in step.
            If myProject.UnitSystem = BinaryResources.GetInt(0) Then
                Cp_apparentVelocity *= BinaryResources.GetDouble(310)
            End If
        End Function

        ''' <summary>
        ''' Возвращает Кажущуюся сейсмическую скорость Сs
        ''' </summary>
        ''' <param name="E50Modul"></param>
        ''' <param name="RoParamLayer"></param>
        ''' <param name="Poisson"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Cs_apparentVelocity(ByRef E50Modul As Double,
                                                   ByRef RoParamLayer As Double,
                                                   ByRef Poisson As Double) As Double
            ' A zero density or zero denominator gives Infinity or NaN, not an exception, and a
            ' negative radicand makes Math.Sqrt return NaN.
            Return Math.Sqrt(E50Modul / (BinaryResources.GetDouble(11) * RoParamLayer * (BinaryResources.GetDouble(9) + Poisson)))
        End Function

        ''' <summary>
        ''' Возвращает Кажущуюся сейсмическую скорость Сs
        ''' </summary>
        ''' <param name="myLayer"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Cs_apparentVelocity(ByRef myLayer As EarthPressure.SoilLayer2,
                                                   ByRef myProject As ProjectInfoHelper.ProjectInfo2,
                                                   ByVal LoadSeisWave As Boolean,
                                                   ByRef LoadOption As Boolean,
                                                   ByRef StrongSubOption As Double,
                                                   ByRef WeakSubOption As Double) As Double
            ' These steps mirror Cp_apparentVelocity line for line, so a change to modulus choice,
            ' unit weight or conversion must be made in both.
            Dim E50Modul As Double

            'сильное или Слабое
            E50Modul = myLayer.ElasticModulus
            If LoadOption Then
                E50Modul = myLayer.GetEatSVE(WeakSubOption, StrongSubOption)
            End If
            Dim RoParamLayer As Double

            'Vp или Vs
            RoParamLayer = myLayer.UnitWeightTotal
            ' LoadSeisWave is ByVal while the other flags are ByRef, but this function reads them
            ' all without writing.
            If LoadSeisWave Then RoParamLayer = myLayer.UnitWeightDry

            'перевод единиц измерения модуля деформаци из Т/м2 в -> КПа
            'Удельный вес из Т/м3 в кг/м3
            Dim ConvertorObj As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(myProject.UnitSystem, BinaryResources.GetInt(3))

            E50Modul *= ConvertorObj.E
            RoParamLayer *= ConvertorObj.Gravity

            'Перевод из * Т/м3 в кг/м3 и 
            E50Modul *= BinaryResources.GetDouble(86)
            RoParamLayer *= BinaryResources.GetDouble(20)

            'определение Cs для каждого слоя (по нему же определение и Cs)
            'Parameters: E50Modul - КПа , RoParamLayer - кг/м3, Poisson - безразмерн
            Cs_apparentVelocity = Cs_apparentVelocity(E50Modul, RoParamLayer, myLayer.PoissonRatio)

            If myProject.UnitSystem = BinaryResources.GetInt(0) Then
                Cs_apparentVelocity *= BinaryResources.GetDouble(310)
            End If
        End Function

        ''' <summary>
        ''' Возвращает РIsv
        ''' </summary>
        ''' <param name="Vn"></param>
        ''' <param name="RoParam"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function PeakStrainVelocity(ByRef Vn As Double,
                                                  ByRef RoParam As Double) As Double
            Return Vn * RoParam / BinaryResources.GetDouble(11)
        End Function

        ''' <summary>
        ''' Возвращает Смещение поверхности Uz
        ''' </summary>
        ''' <param name="Iu50"></param>
        ''' <param name="d"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function SurfaceDisp(ByRef Iu50 As Double,
                                           ByRef d As Double) As Double
            ' The result is linear in Iu50, and d enters only through the power term.
            Return Iu50 * Math.Pow(BinaryResources.GetDouble(17) * d / BinaryResources.GetDouble(10), BinaryResources.GetDouble(11))
        End Function

        ''' <summary>
        ''' выполняется на slope, deltaH/deltaL
        ''' </summary>
        ''' <param name="RicikBoltzmann"></param>
        ''' <param name="Vs"></param>
        ''' <param name="length"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ShearingDistortionTunnelRatio(ByRef RicikBoltzmann As Double,
                                                             ByRef Vs As Double,
                                                             ByRef length As Double) As Double
            Return BinaryResources.GetDouble(60) * RicikBoltzmann * BinaryResources.GetDouble(17) * Math.Pow(Vs, BinaryResources.GetDouble(11)) * length
        End Function

        ''' <summary>
        ''' Возвращает Деформации Eap
        ''' </summary>
        ''' <param name="Sp"></param>
        ''' <param name="Cp"></param>
        ''' <param name="RoParam"></param>
        ''' <param name="Kz"></param>
        ''' <param name="Alfa"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Tunnel_StrainEap(ByRef Sp As Double,
                                                ByRef Cp As Double,
                                                ByRef RoParam As Double,
                                                ByRef Kz As Double,
                                                ByVal Alfa As Double) As Double
            ' Alfa is in degrees and is converted here before any trigonometry.
            Dim rad As Double = GeometryHelpers.ToRadians(Alfa)
            ' At Alfa = 0 the sine is zero and the cosine is one, so the result reduces to Sp /
            ' Cp.
            Return ((Sp / Cp) * Math.Pow(Math.Cos(rad), BinaryResources.GetDouble(11))) + ((Kz * RoParam) * Math.Sin(rad) *
                                                                        Math.Pow(Math.Cos(rad), BinaryResources.GetDouble(11)) / Math.Pow(Cp, BinaryResources.GetDouble(11)))
        End Function

        ''' <summary>
        ''' Возвращает Деформации Eas
        ''' </summary>
        ''' <param name="Ss"></param>
        ''' <param name="Cs"></param>
        ''' <param name="RoParam"></param>
        ''' <param name="Kz"></param>
        ''' <param name="Alfa"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Tunnel_StrainEas(ByRef Ss As Double,
                                                ByRef Cs As Double,
                                                ByRef RoParam As Double,
                                                ByRef Kz As Double,
                                                ByVal Alfa As Double) As Double
            Dim rad As Double = GeometryHelpers.ToRadians(Alfa)
            ' At Alfa = 0 the first term vanishes and the result is Kz * RoParam divided by the Cs
            ' term; at 90 degrees the double cosine is tiny but not exactly zero.
            Return ((Ss / Cs) * Math.Sin(rad) * Math.Cos(rad)) + ((Kz * RoParam) * Math.Pow(Math.Cos(rad), BinaryResources.GetDouble(43)) /
                                                                  Math.Pow(Cs, BinaryResources.GetDouble(11)))
        End Function

        ''' <summary>
        ''' possibly not gonna apply it, giving large value of results
        ''' </summary>
        ''' <param name="Sp"></param>
        ''' <param name="Cp"></param>
        ''' <param name="RoParam"></param>
        ''' <param name="Kz"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Tunnel_StrainEapMax(ByRef Sp As Double,
                                                   ByRef Cp As Double,
                                                   ByRef RoParam As Double,
                                                   ByRef Kz As Double,
                                                   ByVal Alfa As Double) As Double
            Dim rad As Double = GeometryHelpers.ToRadians(Alfa)
            ' The result does not depend on Alfa; it uses fixed coefficients in place of the angle
            ' terms.
            Return (Sp / Cp) + (BinaryResources.GetDouble(886) * Kz * RoParam / Math.Pow(Cp, BinaryResources.GetDouble(11)))
        End Function

        Public Shared Function Tunnel_StrainEasMax(ByRef Ss As Double,
                                                   ByRef Cs As Double,
                                                   ByRef RoParam As Double,
                                                   ByRef Kz As Double,
                                                   ByVal Alfa As Double) As Double
            Dim rad As Double = GeometryHelpers.ToRadians(Alfa)
            ' The Ss term carries an extra divisor that Tunnel_StrainEapMax does not apply to Sp,
            ' so the two forms are not symmetric.
            Return (Ss / (BinaryResources.GetDouble(11) * Cs)) + (Kz * RoParam / Math.Pow(Cs, BinaryResources.GetDouble(11)))
        End Function

        ''' <summary>
        ''' Возвращает искривление тоннеля
        ''' </summary>
        ''' <param name="depth"></param>
        ''' <param name="myProject"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Tunnel_CurvatureDistortion(ByRef depth As Double,
                                                          ByRef myProject As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Kr As Double = BinaryResources.GetDouble(709)
            ' A depth of zero makes z zero, and the division by z below then yields Infinity or
            ' NaN.
            Dim z As Double = depth * BinaryResources.GetDouble(92)
            Dim Iu50 As Double

            'Таб Д.7 СТБ 2089-2011
            'ввод глубины в м
            If myProject.UnitSystem = BinaryResources.GetInt(0) Then
                ' In this unit system z is used directly.
                Iu50 = BinaryResources.GetDouble(887) * Math.Pow(z, BinaryResources.GetDouble(888))
            Else
                ' The other unit system rescales z before applying the same exponent, so both
                ' branches share GetDouble(888).
                Iu50 = BinaryResources.GetDouble(889) * Math.Pow(z / BinaryResources.GetDouble(448), BinaryResources.GetDouble(888))
            End If

            ' Kr is a fixed resource value, not a per-project input, so curvature varies only with
            ' depth and unit system.
            Tunnel_CurvatureDistortion = BinaryResources.GetDouble(615) * (Iu50 / z) * Kr
        End Function

        Public Shared Function gammaStrainMax_Pwave(ByRef Sp As Double,
                                                    ByRef Cp As Double) As Double
            ' The P-wave form divides by an extra factor that the S-wave form below does not use.
            Return Sp / (BinaryResources.GetDouble(11) * Cp)
        End Function

        Public Shared Function gammaStrainMax_Swave(ByRef Ss As Double,
                                                    ByRef Cs As Double) As Double
            Return Ss / Cs
        End Function

        Public Shared Function gammaMaxStrain(ByRef EapMAx As Double,
                                              ByRef EasMax As Double) As Double
            ' The components combine as a root of summed powers, so their signs do not affect the
            ' result.
            Return Math.Sqrt(Math.Pow(EapMAx, BinaryResources.GetDouble(11)) + Math.Pow(EasMax, BinaryResources.GetDouble(11)))
        End Function

        ''' <summary>
        ''' through loop for kuzeles
        ''' </summary>
        ''' <param name="E"></param>
        ''' <param name="Vs"></param>
        ''' <param name="gamma_x"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function gammaMeanFreeField_Kuesel(ByRef E As Double,
                                                         ByRef Vs As Double,
                                                         ByRef gamma_x As Double) As Double
            ' A zero Vs gives Infinity rather than an error, and the result is linear in both E
            ' and gamma_x.
            Return BinaryResources.GetDouble(890) * (E / Math.Pow(Vs, BinaryResources.GetDouble(11))) * gamma_x
        End Function


    End Class
End Module
