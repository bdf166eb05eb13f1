''' <summary>
''' Defines one value type, SoilData2, that carries soil inputs and calculated results as arrays,
''' one element per point, beside a few scalar settings. None of the arrays are allocated here, so
''' each one is Nothing until a caller ReDims or assigns it. Arrays are reference types, so copying
''' a SoilData2 copies only the references, and both copies then share and change the same array
''' contents.
''' </summary>
Module SoilMath

    Public Structure SoilData2

        ''' <summary>
        ''' the geostatic deformation (instantaneous)
        ''' </summary>
        Dim Z As Double
#Region "input"
        ''' <summary>
        ''' Dim inside a Structure makes a Public field, so these members are as reachable from
        ''' outside as the ones marked Public.
        ''' </summary>
        Dim IsActive() As Boolean
        Dim Index As Integer
        Dim DIR As Double
#End Region

        ' calculated
        Public SoilType() As Integer
        Public IsDrained() As Boolean
        Public SoilIndex() As Integer
        Dim LayerIds() As Integer
        Dim Stiffness() As Double
        Dim e50() As Double
        Dim VoidRatio() As Double
        Dim Cohesion() As Double
        Dim Bond() As Double
        Dim FrictionAngle() As Double
        Dim UnitWeight() As Double
        Dim Height() As Double
        ''' <summary>
        ''' Depth is a single value, unlike Height and Thickness, which hold one value per element.
        ''' </summary>
        Dim Depth As Double
        Dim Thickness() As Double
        Public Load() As Double
        Public BulkDensity() As Double
        Public Moisture() As Double
        Public BackPressure() As Double
        Public Porosity() As Double

        Public Overburden() As Double
        Public Pressure() As Double
        Public Flow() As Double
        Public Sv() As Double

        Public Ratio() As Double
        Public TotalForce() As Double
        Public Settlement() As Double
        Public Time() As Double
        Public Strain() As Double
        ' for correlations
        Public OCR() As Double
        Public Ko() As Double
        ' for sorting
        Public IsFixed() As Boolean
        Public R() As Double
        Public Weight() As Double
        Public Rmin() As Double
        Public Rmax() As Double
        Public XValues() As Double
        Public YValues() As Double
        Public xMax() As Double
        Public xMin() As Double
        Public Tolerance As Double
        Public Scale As Double
        ''' <summary>
        ''' Horizontal compression modulus of the soil
        ''' </summary>
        Public Kx() As Double
        Public Tension() As Double
        Public Compression() As Double
        ' per-point values the spring setups and solvers set and read
        Public c(), e(), n(), q(), p(), k(), f(), g(), b(), bA(), bP(), x(), x0(), Fr(), gT(), gD() As Double
        Public Kur(), Kpy(), R0(), Sa(), SaNoFriction(), So(), Sp(), Sht(), tf(), tfDES(), tfTension() As Double
        Public tfTensionDES(), Tshear_A(), Tshear_P(), Phi(), delta(), ActivePressure(), KoPressure() As Double
        Public UnitWeightTotal(), UnitWeightDry(), GammaTotal(), GammaDry() As Double
        Public d(), LayerIndex() As Integer
        Public v(), nqq(), IsSubmerged(), InitialUndrained(), IsUndrained(), Undrained(), IsPresent() As Boolean
        Public IsAboveSurface(), IsWaterLoaded() As Boolean
        ''' <summary>
        ''' These three are plain Double scalars, not arrays, because none of the names carries
        ''' parentheses.
        ''' </summary>
        Public fDM7, i, InterfaceFriction As Double
        ''' <summary>
        ''' The active (Ka) pressure per point, as set in ActivePressure.
        ''' </summary>
        Public ReadOnly Property KaPressure As Double()
            Get
                ' Returns the ActivePressure array itself, so writes through KaPressure land in
                ' ActivePressure, and it reads Nothing until that array is set.
                Return ActivePressure
            End Get
        End Property
    End Structure

End Module
