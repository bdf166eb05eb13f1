''' <summary>
''' Cyclic steel: stress is held between two hardening lines whose offsets grow with the strain
''' range. C fields are committed, T fields trial.
''' </summary>
Public Class uniaxialLawSteel
    Inherits uniaxialLaw

    'Variables for Monotonic response
    Private fy As Double 'yield point, ey=fy/E0: yield strain
    Private E0 As Double  'initial stiffness
    Private b As Double 'ratio of post yield stiffness Ep to initial stiffness E0 (Ep = b*E0)

    '###Variables for cyclic behavior

    Private a1 As Double ' isotropic hardening parameters
    Private a2 As Double
    Private a3 As Double
    Private a4 As Double

    Private CminStrain As Double
    Private CmaxStrain As Double
    Private CshiftP As Double
    Private CshiftN As Double
    Private Cloading As Integer

    ''# Trial and current state variables
    'Trial state for deformation and internal variables
    Private TminStrain As Double
    Private TmaxStrain As Double
    Private TshiftP As Double
    Private TshiftN As Double
    Private Tloading As Integer


    'Current and trial state variables
    Private Cstrain As Double
    Private Cstress As Double
    Private Ctangent As Double

    Private Tstrain As Double
    Private Tstress As Double
    Private Ttangent As Double

    Public Sub New(ByVal matid As Integer, ByVal fy As Double, ByVal E0 As Double, ByVal b As Double,
                   ByVal a1 As Double, ByRef a2 As Double, ByRef a3 As Double, ByRef a4 As Double)

        MyBase.new()
        MyBase.MATid = matid
        'Monotonic and cyclic properties
        Me.fy = fy
        Me.E0 = E0
        Me.b = b
        Me.a1 = a1
        Me.a2 = a2
        Me.a3 = a3
        Me.a4 = a4

        'Initial state for Current and Trial STATES
        ' Current step
        Me.CminStrain = 0.0
        Me.CmaxStrain = 0.0
        Me.CshiftP = 1.0
        Me.CshiftN = 1.0
        Me.Cloading = 0

        'Trial state for deformation and internal variables
        Me.TminStrain = 0.0
        Me.TmaxStrain = 0.0
        Me.TshiftP = 1.0
        Me.TshiftN = 1.0
        Me.Tloading = 0

        'Current and Trial state variables
        Cstrain = 0.0
        Cstress = 0
        Ctangent = E0
        Tstrain = 0
        Tstress = 0
        Ttangent = E0
    End Sub

    Public Overrides Function copyMe() As Object
        ' Built from parameters only, so the copy restarts at zero strain with no history.
        Dim a As New uniaxialLawSteel(MATid, fy, E0, b, a1, a2, a3, a4)
        a.MATid = MATid
        Return a
    End Function
    Public Overrides Function getF(ByRef de As Double) As Double

        ' de is measured from the committed strain, so repeated calls within one step do not pile
        ' up.
        Call SetTrialStrain(Cstrain + de)
        Return Tstress
    End Function

    Public Function SetTrialStrain(ByVal strain As Double) As Integer
        ' Initialize trial state variables -> copy from current state variables
        TminStrain = CminStrain
        TmaxStrain = CmaxStrain
        TshiftP = CshiftP
        TshiftN = CshiftN
        Tloading = Cloading

        Tstrain = Cstrain
        Tstress = Cstress
        Ttangent = Ctangent

        ' Zero out small strains increments
        Dim dStrain As Double = strain - Cstrain
        ' Double.Epsilon is the smallest positive double, so only an exactly equal strain is
        ' skipped.
        If System.Math.Abs(dStrain) > Double.Epsilon Then
            ' Update trial state variables and trial state history variables
            Tstrain = strain
            Call DetermineTrialState(dStrain)
        End If

        Return 0

    End Function

    Public Sub DetermineTrialState(ByVal dStrain As Double)

        Dim fyKin As Double
        Dim Ep As Double
        Dim ey As Double
        Dim kinER As Double
        Dim shiftKinN As Double
        Dim shiftKinP As Double
        Dim stressKinN As Double
        Dim stressKinP As Double
        Dim stressTrial As Double
        Dim minStress As Double
        Dim maxStress As Double

        ' Set material params
        fyKin = fy * (1 - b)
        Ep = b * E0
        ey = fy / E0

        shiftKinN = TshiftN * fyKin
        shiftKinP = TshiftP * fyKin

        kinER = Ep * Tstrain
        stressKinN = kinER - shiftKinN
        stressKinP = kinER + shiftKinP

        ' Determine trial stress -> elastic predictor
        stressTrial = Cstress + E0 * dStrain

        ' Elastic predictor clipped from above by stressKinP, then from below by stressKinN.
        minStress = stressKinP
        If (minStress < stressTrial) Then
            Tstress = minStress
        Else
            Tstress = stressTrial
        End If

        maxStress = stressKinN
        If (maxStress > Tstress) Then
            Tstress = maxStress
        End If

        ' Determine trial tangent
        If (System.Math.Abs(Tstress - stressTrial) < Double.Epsilon) Then
            ' Unclipped stress means an elastic step; a clipped one takes the slope Ep.
            Ttangent = E0
        Else
            Ttangent = Ep
        End If
        ' ========================================
        ' Set loading condition -> 0 = elastic, 1 = plastic loading, -1 = plastic unloading

        If Tloading = 0 And dStrain <> 0.0 Then
            ' The first move only sets the direction; shift factors change only at later
            ' reversals.
            If dStrain > 0.0 Then
                Tloading = 1
            Else
                Tloading = -1
            End If
        End If

        '-------------------
        'Isotropic evolution
        If Tloading = 1 And dStrain < 0.0 Then 'if from loading start unloading
            Tloading = -1

            ' Cstrain is the reversal point, so it widens the strain range.
            If Cstrain > TmaxStrain Then
                TmaxStrain = Cstrain
            End If

            ' Example: range 0.004, a2 = 1, ey = 0.002 gives ratio 1, so TshiftN = 1 + a1.
            ' TmaxStrain never drops below TminStrain.
            TshiftN = 1 + a1 * (((TmaxStrain - TminStrain) / (2 * a2 * ey)) ^ 0.8)

        End If

        If Tloading = -1 And dStrain > 0.0 Then   'if from unloading start loading (new hardening)
            Tloading = 1
            If Cstrain < TminStrain Then
                TminStrain = Cstrain
            End If

            TshiftP = 1 + a3 * (((TmaxStrain - TminStrain) / (2 * a4 * ey)) ^ 0.8)
        End If

    End Sub

    Public Overrides Function getKel() As Double
        Return E0
    End Function
    Public Overrides Function getK(ByRef de As Double) As Double
        ' Sets the same trial state as getF.
        Call SetTrialStrain(Cstrain + de)
        Return Ttangent
    End Function
    ''' <summary>
    ''' Commits whatever trial was last computed, so call getF or getK with the final increment
    ''' first.
    ''' </summary>
    Public Overrides Sub update()

        'Save trial state variables & trial history variables for current state
        CminStrain = TminStrain
        CmaxStrain = TmaxStrain
        CshiftP = TshiftP
        CshiftN = TshiftN
        Cloading = Tloading

        Cstrain = Tstrain
        Cstress = Tstress
        Ctangent = Ttangent

    End Sub

End Class
