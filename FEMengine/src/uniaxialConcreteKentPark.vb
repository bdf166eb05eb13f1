''' <summary>
''' Uniaxial concrete law with no tensile strength: any positive strain gives zero stress and zero
''' tangent. Loading beyond the previous minimum strain follows a parabolic-then-linear envelope.
''' Unloading and reloading run along a straight line to an end strain where the stress reaches
''' zero. getF and getK apply an increment to the committed strain through SetTrialStrain, which
''' first rebuilds every trial variable from its committed copy; update copies trial to committed
''' once a step is accepted.
''' </summary>
Public Class uniaxialConcreteKentPark
    Inherits uniaxialLaw
    Private fpc, epsc0, fpcu, epscu As Double
    Private Ec As Double
    Private PostUltimateFail As Boolean
    Private CminStrain As Double
    Private CunloadSlope As Double
    Private CendStrain As Double
    Private Cstrain As Double
    Private Cstress As Double
    Private Ctangent As Double

    Private TminStrain As Double
    Private TunloadSlope As Double
    Private TendStrain As Double
    Private Tstrain As Double
    Private Tstress As Double
    Private Ttangent As Double
    Public Sub New(ByVal matid As Integer, ByVal fc As Double, ByVal Ec As Double, ByVal fu As Double, ByVal eu As Double, ByRef PostUltimateFail As Boolean)
        MATid = matid
        fpc = fc
        ' This is the strain at peak stress. For example, fc = −30 and Ec = 30000 give −0.002, and
        ' the envelope's initial slope 2·fpc/epsc0 then equals Ec.
        epsc0 = 2.0 * fc / Ec
        fpcu = fu
        epscu = eu
        Me.PostUltimateFail = PostUltimateFail
        Me.Ec = Ec
        Ctangent = Ec
        CunloadSlope = Ec
        Ttangent = Ec
    End Sub
    ''' <summary>
    ''' Builds a new instance from the parameters only, so no strain history is carried over.
    ''' </summary>
    Public Overrides Function copyMe()
        Return New uniaxialConcreteKentPark(MATid, fpc, Ec, fpcu, epscu, PostUltimateFail) With {.MATid = MATid}
    End Function
    Public Overrides Function getF(ByRef de As Double) As Double
        SetTrialStrain(Cstrain + de)
        Return Tstress
    End Function
    Public Function SetTrialStrain(ByVal strain As Double) As Integer
        TminStrain = CminStrain
        TendStrain = CendStrain
        TunloadSlope = CunloadSlope

        Tstress = Cstress
        Ttangent = Ctangent
        Tstrain = Cstrain

        SetTrialStrain = 0
        ' An unchanged strain keeps the committed values that were just copied in.
        If Math.Abs(strain - Cstrain) < Double.Epsilon Then Return 0
        Tstrain = strain

        If Me.Tstrain > 0.0 Then
            Tstress = 0.0
            Ttangent = 0.0
            Return 0
        End If

        TunloadSlope = Me.CunloadSlope

        Dim tempStress As Double

        ' Stress on the current unload line through the committed point; it is used as a bound in
        ' both branches below.
        tempStress = Cstress + TunloadSlope * Tstrain - TunloadSlope * Cstrain

        ' On further compression, the envelope or reload result is taken unless the unload line
        ' gives a less compressive stress.
        If strain < Cstrain Then 'reloading case
            TminStrain = CminStrain
            TendStrain = CendStrain
            Reload()
            If tempStress > Tstress Then
                Tstress = tempStress
                Ttangent = TunloadSlope
            End If
        Else 'unloading case
            If tempStress <= 0.0 Then
                Tstress = tempStress
                Ttangent = TunloadSlope
            Else
                Tstress = 0.0
                Ttangent = 0.0
            End If
        End If
        Return 0
    End Function
    Public Sub Reload()
        ' Passing the previous minimum strain moves the state onto the envelope and sets new
        ' unloading parameters from that point.
        If Me.Tstrain <= Me.TminStrain Then
            Me.TminStrain = Tstrain
            Envelope()
            Unload()
        ElseIf Me.Tstrain <= TendStrain Then
            Ttangent = TunloadSlope
            Tstress = Ttangent * (Tstrain - TendStrain)
        Else
            Tstress = 0.0
            Ttangent = 0.0
        End If
    End Sub
    Private Sub Envelope()
        If Me.Tstrain > epsc0 Then
            Dim eta As Double = Tstrain / epsc0
            Tstress = fpc * (2.0 * eta - eta * eta)
            Dim Et0 As Double = 2.0 * fpc / epsc0
            Ttangent = Et0 * (1.0 - eta)
        ElseIf Tstrain > epscu Then
            Ttangent = (fpc - fpcu) / (epsc0 - epscu)
            Tstress = fpc + Ttangent * (Tstrain - epsc0)
        Else
            Tstress = fpcu
            Ttangent = 0.0
        End If
    End Sub
    Private Sub Unload()
        ' epscm is the less compressive of the minimum strain and epscu. Example with fc = −30, Ec
        ' = 30000 and a minimum of −0.002 at −30: eta = 1, beta = 0.275, end strain −0.00055, U1 =
        ' −0.00145 ≤ −0.001, so the slope is the secant −30/−0.00145 ≈ 20690. A U1 nearer zero
        ' than unloadStrain caps the slope at Et0 and moves the end strain instead.
        Dim epscm As Double = Math.Max(TminStrain, epscu)
        Dim eta As Double = epscm / epsc0
        Dim beta As Double = 0.707 * (eta - 2.0) + 0.834
        If eta < 2.0 Then beta = 0.145 * eta * eta + 0.13 * eta
        TendStrain = beta * epsc0

        Dim U1 As Double = TminStrain - TendStrain
        Dim Et0 As Double = 2.0 * fpc / epsc0
        Dim unloadStrain As Double = Tstress / Et0

        If U1 > -Double.Epsilon Then
            TunloadSlope = Et0
        ElseIf U1 <= unloadStrain Then
            TendStrain = TminStrain - U1
            TunloadSlope = Tstress / U1
        Else
            TendStrain = TminStrain - unloadStrain
            TunloadSlope = Et0
        End If
    End Sub
    Public Overrides Function getKel() As Double
        Return Ec
    End Function
    Public Overrides Function getK(ByRef de As Double) As Double
        SetTrialStrain(Cstrain + de)
        Return Ttangent
    End Function
    Public Overrides Sub update()
        CminStrain = TminStrain
        CunloadSlope = TunloadSlope
        CendStrain = TendStrain
        Cstrain = Tstrain
        Cstress = Tstress
        Ctangent = Ttangent
    End Sub
End Class
