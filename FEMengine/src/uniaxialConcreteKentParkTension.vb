''' <summary>
''' Uniaxial concrete law with tension softening. Compression follows a parabolic-then-linear
''' envelope. Unloading from the most compressive strain reached runs along a secant aimed at a
''' residual point. Past the strain where that secant reaches zero stress, a linear tension branch
''' softens to zero. setTrialStrain rebuilds ecmin, dept and the energy from their committed copies;
''' getF and getK apply increments to the committed strain, and update commits.
''' </summary>
Public Class uniaxialConcreteKentParkTension
    Inherits uniaxialLaw
    Dim fc, epsc0, fcu, epscu, rat As Double

    Dim ft, Ets As Double
    Dim Ec As Double ' Initial Young's modulus

    Dim ecminP, deptP As Double
    Dim epsP, sigP, eP As Double 'committed history variables
    Dim ecmin, dept As Double
    Dim sig, e As Double 'trial history variables
    Dim eps As Double
    Dim TEnergy As Double = 0.0
    Dim CEnergy As Double = 0.0
    Public Sub New(ByVal matid As Integer, ByVal fc As Double, ByVal Ec As Double, ByVal ft As Double, ByVal fu As Double, ByVal eu As Double)
        MATid = matid
        Me.fc = fc
        epsc0 = 2.0 * fc / Ec
        fcu = fu
        epscu = eu

        Me.ft = ft
        Me.Ec = Ec
        ' Since E0 equals Ec, this is Ec/20, the softening slope after the tensile strength ft.
        Ets = 0.1 * fc / epsc0
        rat = 0.2
        eP = Ec
        e = Ec
    End Sub
    Public Overrides Function copyMe()
        Return New uniaxialConcreteKentParkTension(MATid, fc, Ec, ft, fcu, epscu) With {.MATid = MATid}
    End Function
    Public Overrides Function getF(ByRef de As Double) As Double
        setTrialStrain(epsP + de)
        Return sig
    End Function
    Public Function setTrialStrain(ByVal trialStrain As Double) As Integer
        Dim E0 As Double = fc * 2.0 / epsc0

        ecmin = ecminP
        dept = deptP
        TEnergy = CEnergy
        eps = trialStrain
        Dim dStrain As Double = eps - epsP

        ' sig and e are not reset here, so a zero increment returns the values set by the previous
        ' trial call.
        If (Math.Abs(dStrain) < Double.Epsilon) Then
            setTrialStrain = 0
            Exit Function
        End If

        If (eps < ecmin) Then
            'loading
            Compr_Envlp(eps, sig, e)
            ecmin = eps
        Else
            Dim fr As Double = (fcu - rat * E0 * epscu) / (E0 * (1.0 - rat))
            Dim sigRes As Double = E0 * fr
            'unloading and/or reloading
            ' check if current unload or reload branch goes below envelope
            Dim sigr0, Er0 As Double
            Compr_Envlp(ecmin, sigr0, Er0)
            ' Secant from the envelope point at ecmin towards (fr, sigRes). epsc is where this
            ' line crosses zero stress.
            Dim Er As Double = (sigr0 - sigRes) / (ecmin - fr)
            Dim epsc As Double = ecmin - sigr0 / Er

            If (eps <= epsc) Then
                ' occurrence of crack in compression
                Dim sigtemp As Double = sigr0 + Er * (eps - ecmin)
                Dim sigHalfSlope As Double = Er * 0.5 * (eps - epsc)
                ' Elastic trial from the committed stress. It is kept between the secant line and
                ' a half-slope line through epsc.
                sig = sigP + E0 * dStrain
                e = E0
                If (sig <= sigtemp) Then
                    sig = sigtemp
                    e = Er
                End If
                If (sig >= sigHalfSlope) Then
                    sig = sigHalfSlope
                    e = 0.5 * Er
                End If
            Else
                Dim epst0 As Double = epsc + dept
                ' Up to the largest tensile strain dept reached so far, the stress follows a
                ' secant from epsc to the tension envelope point at dept. Beyond it, the envelope
                ' itself is followed and dept grows.
                If (eps <= epst0) Then
                    Dim Et0, sigt0 As Double
                    Tens_Envlp(dept, sigt0, Et0)
                    If ((dept) <> 0.0) Then
                        e = sigt0 / dept
                    Else
                        e = E0
                    End If
                    sig = e * (eps - epsc)
                Else
                    Tens_Envlp(eps - epsc, sig, e)
                    dept = eps - epsc
                End If
            End If
        End If
        ' Trapezoidal work increment. For example, sigP = 0 and sig = −10 over a strain change of
        ' −0.0005 add 0.0025.
        TEnergy += 0.5 * (sigP + sig) * (eps - epsP)
        setTrialStrain = 0
    End Function
    Public Sub Tens_Envlp(ByVal epsc As Double, ByRef sigc As Double, ByRef Ect As Double)
        Dim E0 As Double = fc * 2.0 / (epsc0)
        Dim epst0 As Double = ft / E0
        ' Example: ft = 3 and E0 = 30000 with Ets = 1500 give epst0 = 0.0001 and epst1 = 0.0021,
        ' where ft − Ets·0.002 is exactly zero.
        Dim epst1 As Double = ft * (1.0 / Ets + 1.0 / E0)
        If (epsc <= epst0) Then
            sigc = epsc * E0
            Ect = E0
        ElseIf (epsc <= epst1) Then
            Ect = -Ets
            sigc = ft - Ets * (epsc - epst0)
        Else
            ' After full softening the tangent is a tiny positive value rather than zero; the
            ' compression plateau does the same.
            Ect = 0.0000000001
            sigc = 0.0
        End If
    End Sub
    Public Sub Compr_Envlp(ByVal epsc As Double, ByRef sigc As Double, ByRef Ect As Double)
        Dim E0 As Double = 2.0 * fc / epsc0
        Dim x As Double = epsc / epsc0
        If (epsc >= epsc0) Then
            sigc = fc * x * (2.0 - x)
            Ect = E0 * (1.0 - x)
        ElseIf (epsc > epscu) Then
            sigc = (fcu - fc) * (epsc - epsc0) / (epscu - epsc0) + fc
            Ect = (fcu - fc) / (epscu - epsc0)
        Else
            sigc = fcu
            Ect = 0.0000000001
        End If
    End Sub
    Public Overrides Function getKel() As Double
        Return Ec
    End Function
    Public Overrides Function getK(ByRef de As Double) As Double
        setTrialStrain(epsP + de)
        Return e
    End Function
    Public Overrides Sub update()
        ecminP = ecmin
        deptP = dept
        eP = e
        sigP = sig
        epsP = eps
        CEnergy = TEnergy
    End Sub
End Class
