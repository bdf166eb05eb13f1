Partial Module MOD_Seismic
    Public Class SeismicCalculator


        'the following " Gravity" refers to g
#Region "Seismic Wave Calculations"
        ''' <summary>
        ''' UnitSystem 1 is imperial; every other value is treated as metric.
        ''' </summary>
        Public Shared Function gAcceleration(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Returns g = gravitational acceleration
            If MyI.UnitSystem = 1 Then
                Return 32.174 'ft/sec^2
            Else
                Return 9.80665 'm/sec^2
            End If

        End Function
        ''' <summary>
        ''' v=0.5 makes the denominator zero.
        ''' </summary>
        Public Shared Function Cp_apparentVelocity(ByRef E As Double, ByRef gamma As Double, ByRef v As Double) As Double
            'Returns the apparent Vp, EC 8-2: Annex B ,section 3
            'units are input as METRIC: E= kPa, gamma= kN/m3
            Return Math.Sqrt(E * (1 - v) / (gamma * (1 + v) * (1 - (2 * v))))

        End Function
        Public Shared Function Cp_apparentVelocity(ByRef SL As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal IsAboveGWT As Boolean, ByRef CalculateAtSVE As Boolean, ByRef sve As Double,
                                                   ByRef MyOCR As Double) As Double
            'Returns the apparent Vp, EC 8-2: Annex B ,section 3
            Dim Vel, E, GammaBulk As Double
            E = SL.ElasticModulus
            If CalculateAtSVE = True Then
                ' Stiffness at the given effective stress replaces the layer's nominal E.
                E = SL.GetEatSVE(MyOCR, sve)
            End If
            GammaBulk = SL.UnitWeightTotal
            ' Above the water table the dry unit weight is used, below it the total unit weight.
            If IsAboveGWT = True Then
                GammaBulk = SL.UnitWeightDry
            End If
            'first convert to metric
            With ModMain.DetermineUnitConvertor(MyI.UnitSystem, 2)
                E = E * .E
                GammaBulk = GammaBulk * .Gravity
            End With
            E = E * 1000.0   'to kPa from MPa
            GammaBulk = GammaBulk * 101.4
            Vel = SeismicCalculator.Cp_apparentVelocity(E, GammaBulk, SL.PoissonRatio)
            If MyI.UnitSystem = 1 Then
                ' 1/0.3048 converts m/s to ft/s.
                Vel = Vel * 3.280839895013123 'to ft/sec
            End If
            Return Vel
        End Function
        Public Shared Function Cs_apparentVelocity(ByRef E As Double, ByRef gamma As Double, ByRef v As Double) As Double
            'Returns the apparent Vs EC 8-2: Annex B ,section 3
            'units are input as METRIC: E= kPa, gamma= kN/m3
            Return Math.Sqrt(E / (2 * gamma * (1 + v)))
        End Function
        Public Shared Function Cs_apparentVelocity(ByRef SL As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal IsAboveGWT As Boolean, ByRef CalculateAtSVE As Boolean, ByRef sve As Double,
                                                   ByRef MyOCR As Double) As Double
            'Returns the apparent Vs EC 8-2: Annex B ,section 3

            Dim Vel, E, GammaBulk As Double
            E = SL.ElasticModulus
            If CalculateAtSVE = True Then
                E = SL.GetEatSVE(MyOCR, sve)
            End If
            GammaBulk = SL.UnitWeightTotal
            If IsAboveGWT = True Then
                GammaBulk = SL.UnitWeightDry
            End If
            'first convert to metric
            With ModMain.DetermineUnitConvertor(MyI.UnitSystem, 2)
                E = E * .E
                GammaBulk = GammaBulk * .Gravity
            End With
            E = E * 1000.0   'to kPa from MPa
            GammaBulk = GammaBulk * 101.4
            Vel = SeismicCalculator.Cs_apparentVelocity(E, GammaBulk, SL.PoissonRatio)
            If MyI.UnitSystem = 1 Then
                Vel = Vel * 3.280839895013123 'to ft/sec
            End If
            Return Vel
        End Function
        Public Shared Function Psv(ByRef PSA_Lsec2 As Double, ByRef T As Double) As Double
            ' Returns the peak seismic velocity
            Return PSA_Lsec2 * T / 2
        End Function
        ''' <summary>
        ''' Example: PSA=2 m/s^2 and T=1 s give 2*(0.5/pi)^2 = 0.0507 m.
        ''' </summary>
        Public Shared Function SurfaceDisp(ByRef PSA As Double, ByRef T As Double) As Double
            ' Returns the peak seismic displacement
            Return PSA * ((0.5 * T / Math.PI) ^ 2)
        End Function
        Public Shared Function ShearingDistortionTunnelRatio(ByRef Hrock As Double, ByRef Vave As Double, ByRef k As Double) As Double
            'Returns shearing distortion ratio of tunnel
            Return 5 * Hrock * 0.5 * (Vave ^ 2) * k
        End Function
        Public Shared Function Tunnel_StrainEap(ByRef Vp As Double, ByRef Cp As Double, ByRef ap As Double, ByRef R As Double,
                                    ByVal IncidenceAngleDEG As Double) As Double
            Dim Inc As Double = GeometryHelpers.ToRadians(IncidenceAngleDEG)
            ' At zero incidence this reduces to Vp/Cp, since the curvature term is multiplied by
            ' sin(Inc).
            Return (Vp / Cp) * (Math.Cos(Inc) ^ 2) + R * ap * Math.Sin(Inc) * (Math.Cos(Inc) ^ 2) / (Cp ^ 2)
        End Function
        Public Shared Function Tunnel_StrainEas(ByRef Vs As Double, ByRef Cs As Double, ByRef as1 As Double, ByRef R As Double,
                                  ByVal IncidenceAngleDEG As Double) As Double
            'Returns the axial strain, ea_s, of the seismic-induced tunnel deformation (Kouretzis, PhD 2012)
            Dim Inc As Double = GeometryHelpers.ToRadians(IncidenceAngleDEG)
            ' At 90 deg incidence both terms vanish because each carries cos(Inc).
            Return (Vs / Cs) * Math.Sin(Inc) * Math.Cos(Inc) + R * as1 * (Math.Cos(Inc) ^ 3) / (Cs ^ 2)
        End Function
        Public Shared Function Tunnel_StrainEapMax(ByRef Vp As Double, ByRef Cp As Double, ByRef ap As Double, ByRef R As Double,
                                  ByVal IncidenceAngleDEG As Double) As Double
            Dim Inc As Double 'radians
            Inc = GeometryHelpers.ToRadians(IncidenceAngleDEG)
            ' Envelope over all incidence angles, so the angle argument has no effect on the
            ' result.
            Return Vp / Cp + 0.385 * R * ap / (Cp ^ 2)
        End Function
        Public Shared Function Tunnel_StrainEasMax(ByRef Vs As Double, ByRef Cs As Double, ByRef as1 As Double, ByRef R As Double,
                                  ByVal IncidenceAngleDEG As Double) As Double
            'Returns the axial strain, ea_s, of the seismic-induced tunnel deformation (Kouretzis, PhD 2012)
            Dim Inc As Double 'radians
            Inc = GeometryHelpers.ToRadians(IncidenceAngleDEG)
            Return (Vs / (2 * Cs)) + (R * as1 / (Cs ^ 2))
        End Function
        Public Shared Function Tunnel_CurvatureDistortion(ByRef D As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim FS As Double = 0.24
            Dim WaveLength, Amplitude As Double
            ' Imperial amplitude uses the wavelength in ft. The metric branch converts the
            ' wavelength to ft and scales by 1.1E-08*0.3048=3.3528E-09, so its amplitude is in
            ' metres.
            WaveLength = D * 6
            If MyI.UnitSystem = 1 Then
                Amplitude = 1.1E-08 * (WaveLength ^ 1.95)
            Else
                Amplitude = 3.3528E-09 * ((WaveLength / 0.3048) ^ 1.95)
            End If
            ' Both branches give the same ratio up to units. Example: D=10 ft gives a wavelength
            ' of 60 ft, an amplitude of 1.1E-08*60^1.95=3.2E-05 ft, and
            ' 5.2*(3.2E-05/60)*0.24=6.7E-07.
            Return 5.2 * (Amplitude / WaveLength) * FS
        End Function
        Public Shared Function gammaStrainMax_Pwave(ByRef Vp As Double, ByRef Cp As Double) As Double
            ' The P-wave strain is half the S-wave form for the same velocity ratio.
            Return Vp / (2 * Cp)
        End Function
        Public Shared Function gammaStrainMax_Swave(ByRef Vs As Double, ByRef Cs As Double) As Double
            Return Vs / Cs
        End Function
        ''' <summary>
        ''' Root sum of squares, e.g. 3E-4 and 4E-4 give 5E-4.
        ''' </summary>
        Public Shared Function gammaMaxStrain(ByRef gammaStrainP As Double, ByRef gammaStrainS As Double) As Double
            'returns maximum shear strains
            Return Math.Sqrt((gammaStrainP ^ 2) + (gammaStrainS ^ 2))
        End Function
        ''' <summary>
        ''' Returns the mean free field distortion for a pile, ie Kuesel method for approximations
        ''' </summary>
        Public Shared Function gammaMeanFreeField_Kuesel(ByRef Hsoil As Double, ByRef VshearWave As Double, ByRef aMax As Double) As Double
            ' Hsoil, aMax and VshearWave must share one length and time unit for a dimensionless
            ' result.
            Return 2.3 * (Hsoil / (VshearWave ^ 2)) * aMax
        End Function
#End Region

    End Class

End Module
