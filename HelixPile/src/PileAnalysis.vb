' Axial and lateral capacity of the piles under a pier-type wall and axial (geotechnical) capacity
' of the wall itself, with the settings these checks read.
Module PileAnalysis

    ' The pile capacity settings; the callers read entry 0.
    Public PileSettingsList As New List(Of PileSettings) From {New PileSettings(0)}

    Public Class PileSettings
        ' No file sets these values: they stay the type's defaults (0 / False) until a form or file
        ' gives them.
        Public UnitSystem As Integer
        Public mSkin As Double              ' factor on the skin friction
        Public LimitSkinFriction As Boolean ' the overburden stops growing below the critical depth (20 diameters)
        Public FSallow As Double            ' factor of safety on the ultimate axial capacity
        Public FSeq As Double               ' the same in a seismic stage
        Public TensionRP As Double          ' tension capacity, percent of the compression skin capacity
        Public UseBonds As Boolean          ' skin friction from the soils' grout bond values

        Public Sub New(ByVal Units As Integer)
            UnitSystem = Units
        End Sub

        ' Bearing area of the wall's toe per unit length: the axial area of the section as the FE
        ' plate takes it, or the full footprint (thickness x unit length) when Plugged; hw returns
        ' the wall's thickness.
        Public Function WallEffective_BearingArea(ByRef Section As Object, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal Plugged As Boolean, ByVal PerUnitWidth As Boolean, ByRef hw As Double) As Double
            Dim w As WallDesign.Wall = TryCast(Section, WallDesign.Wall)
            If w Is Nothing Then Return 0
            hw = w.Width
            If Plugged Then Return hw
            Dim p As CountryLookup.ProjectModel = CountryLookup.Project3D
            Dim a As Double = WallDesign.PlateGenerator.WallAxialArea(w, Info, p.Steel, p.Concrete, p.RebarSteel, p.RebarSteel)
            If PerUnitWidth AndAlso w.S > 0 Then a /= w.S
            Return a
        End Function

        ' Ultimate axial capacity of wall WallIndex of the section in a stage, per unit length: skin
        ' friction on both faces below the excavation (ELpass) down to the toe, times mSkin, plus the
        ' toe resistance over the bearing area.
        Public Function WallAxialUltimate(ByVal Stage As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByVal WallIndex As Integer, ByRef Boring As BoringHelpers.Boring, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByVal Bonds As Boolean, ByRef Project As CountryLookup.ProjectModel) As Double
            Dim wm As StageHelpers.WallModel = Section.Walls(WallIndex)
            Dim rw As WallAnalysis.RetainingWall = wm.MyWall
            Dim st As StageListHelpers.StageSettings = wm.Stages(Math.Min(Stage, wm.Stages.Count - 1))
            Dim yTop As Double = Math.Min(rw.ELpass, rw.Top)
            Dim yToe As Double = rw.Top - rw.L
            If yToe >= yTop Then Return 0
            Dim hw As Double
            Dim area As Double = WallEffective_BearingArea(Section.GetWallSection(WallIndex, Project), Section.ProjectInfo, False, False, hw)
            Dim skin As Double = SkinCapacity(Boring, Soils, st, yTop, yTop, yToe, 2.0, Bonds, True, LimitSkinFriction, hw)
            Return skin * mSkin + area * TipResistance(Boring, Soils, st, yTop, yToe, LimitSkinFriction, hw)
        End Function

        ' Allowable axial capacity of each wall of the section in every stage (WallSolver.ValuesBr)
        ' and the ratio of the stage's largest axial force to it (ValuesBq).
        Public Sub WallAxial_CalcGeoAxial(ByRef Section As SummaryTableBuilder.DesignSection, ByRef Settings As PileSettings, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Boring As BoringHelpers.Boring, ByVal Bonds As Boolean, ByRef Log As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)
            For j As Integer = 0 To Section.Walls.Count - 1
                For i As Integer = 0 To Section.Walls(j).Stages.Count - 1
                    WallAxialGeotechCapacityCalcs(i, Section, j, Section.Walls(j).Stages(i).DR_Side, Settings, Boring, Soils, Bonds, Log, Project)
                Next
            Next
        End Sub

        ' The axial capacity check of one wall in one stage: ValuesBr = allowable capacity, ValuesBq =
        ' largest axial force of the stage (RES.MaxPressure, set by SetMaxMinAxialForces) over it.
        Public Sub WallAxialGeotechCapacityCalcs(ByVal Stage As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByVal WallIndex As Integer, ByVal DR_Side As Integer, ByRef Settings As PileSettings, ByRef Boring As BoringHelpers.Boring, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByVal Bonds As Boolean, ByRef Log As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)
            Dim solver As WallAnalysis.WallSolver = Section.Walls(WallIndex).Settings
            Dim st As StageListHelpers.StageSettings = Section.Walls(WallIndex).Stages(Stage)
            Dim fs As Double = Settings.FSallow
            If st.EQ_Use AndAlso Settings.FSeq > 0 Then fs = Settings.FSeq
            Dim qall As Double = Settings.WallAxialUltimate(Stage, Section, WallIndex, Boring, Soils, Bonds, Project) / fs
            solver.ValuesBr(Stage) = qall
            If qall > 0 Then
                solver.ValuesBq(Stage) = Math.Abs(solver.RES.MaxPressure(Stage)) / qall
            Else
                solver.ValuesBq(Stage) = 0
            End If
        End Sub

        ' The ratio of axial force to allowable capacity of every stage of every wall, from the stored
        ' capacities (ValuesBr) and each stage's largest axial force along the wall.
        Public Sub WallAxial_SetLocalRatEnvelopes(ByRef Section As SummaryTableBuilder.DesignSection)
            For Each wm As StageHelpers.WallModel In Section.Walls
                Dim solver As WallAnalysis.WallSolver = wm.Settings
                For i As Integer = 0 To Math.Min(solver.ValuesBq.GetUpperBound(0), solver.RES.Pressure.GetUpperBound(1))
                    Dim pmax As Double = 0
                    For k As Integer = 0 To solver.RES.Pressure.GetUpperBound(0)
                        pmax = Math.Max(pmax, Math.Abs(solver.RES.Pressure(k, i)))
                    Next
                    If solver.ValuesBr(i) > 0 Then solver.ValuesBq(i) = pmax / solver.ValuesBr(i) Else solver.ValuesBq(i) = 0
                Next
            Next
        End Sub
    End Class

    ' Ultimate axial capacity of a pile (support) of a pier-type wall: skin friction along its
    ' embedded length below the ground at Ytop (times SkinFactor), plus the tip resistance in
    ' compression. The pile runs from its head (Elevation) Lfree along its angle from the horizontal.
    Public Function PILE_FindAxialCapacity(ByVal StageIndex As Integer, ByRef Pile As SoilReinforcement.Support, ByVal Ytop As Double, ByRef Boring As BoringHelpers.Boring, ByRef Wall As WallAnalysis.RetainingWall, ByRef Stage As StageListHelpers.StageSettings, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByVal Segments As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByVal LimitSkinFriction As Boolean, ByVal SkinFactor As Double, ByVal Compression As Boolean, ByVal Units As Integer, ByRef XSec As WallStressCalculator.WallData, ByRef Settings As PileSettings, ByRef Repeat As Boolean, ByRef Solver As WallAnalysis.WallSolver, ByRef Log As FileUtilities.LogFile, ByRef Model As CountryLookup.ProjectModel) As Double
            Dim Ix, D, b, E As Double
            WallStressCalculator.GetPileSizeFromSupport(Pile, Ix, D, b, E, Units, Model)
            Dim sinA As Double = Math.Abs(Math.Sin(Pile.Angle * Math.PI / 180.0))
            If sinA = 0 Then Return 0
            Dim yTip As Double = Pile.Elevation - Pile.Lfree * sinA
            Dim yHead As Double = Math.Min(Pile.Elevation, Ytop)
            If yTip >= yHead Then Return 0
            Dim round As Boolean = Model.Corners(Pile.Index).BeamData.Type = 0
            Dim perimeter As Double = If(round, Math.PI * D, 2.0 * (D + b))
            Dim tipArea As Double = If(round, Math.PI * D * D / 4.0, D * b)
            ' skin along the pile's axis: the vertical thickness of each layer over the sine of the angle
            Dim skin As Double = SkinCapacity(Boring, Soils, Stage, Ytop, yHead, yTip, perimeter / sinA, Settings.UseBonds, False, LimitSkinFriction, D) * SkinFactor
            If Not Compression Then Return skin
            Return skin + tipArea * TipResistance(Boring, Soils, Stage, Ytop, yTip, LimitSkinFriction, D)
    End Function

    ' Coefficient of horizontal subgrade reaction (force/length^3) along the vertical line at X from
    ' Ytop down to Ybot: the soils' kReese averaged over the thickness of each layer on the line.
    ' Reference is not used here.
    Public Function Find_SubgradeModulusAlongVerticalLine(ByVal StageIndex As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Boring As BoringHelpers.Boring, ByRef Stage As StageListHelpers.StageSettings, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double, ByVal Ytop As Double, ByVal Ybot As Double, ByRef Wall As WallAnalysis.RetainingWall, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByVal Reference As Double, ByVal D As Double, ByVal Units As Integer, ByRef Repeat As Boolean, ByRef Solver As WallAnalysis.WallSolver, ByRef Model As CountryLookup.ProjectModel) As Double
        Dim sum As Double, h As Double
        For Each seg As Double() In LayerSegments(Boring, Ytop, Ybot)
            Dim soil As EarthPressure.SoilLayer2 = Soils(Boring.Layers(CInt(seg(0))).SoilTypeIndex)
            sum += soil.kReese * (seg(1) - seg(2)) : h += seg(1) - seg(2)
        Next
        If h <= 0 Then Return 0
        Return sum / h
    End Function

    ' NAVFAC DM-7.2 lateral analysis of a row of piles joined by a rigid cap: relative stiffness
    ' T = (EI/f)^(1/5); a long pile's head deflection is Cy P T^3/EI and its largest moment Cm P T
    ' (free head Cy = 2.43, Cm = 0.77; fixed head Cy = 0.93, Cm = 0.93), plus the cantilever above
    ' the ground (height He). The cap moves as one: each pile takes the share of the horizontal
    ' load (per unit width, piles at spacing W) its stiffness gives. Returns per pile the load P
    ' and moment M, and the cap deflection Dx.
    Public Sub DM7_LateralPileAnalysis(ByVal Fixity As Integer, ByRef X() As Double, ByRef Lemb() As Double, ByRef W() As Double, ByRef f() As Double, ByVal HLoad As Double, ByRef He() As Double, ByRef D() As Double, ByRef b() As Double, ByRef I() As Double, ByRef E() As Double, ByVal Units As Integer, ByRef P() As Double, ByRef M() As Double, ByRef Dx As Double)
        Dim n As Integer = I.GetUpperBound(0)
        Dim k(n) As Double, T(n) As Double
        Dim fixedHead As Boolean = Fixity <> 0
        Dim cy As Double = If(fixedHead, 0.93, 2.43), cm As Double = If(fixedHead, 0.93, 0.77)
        Dim sumK As Double
        For j As Integer = 0 To n
            Dim EI As Double = E(j) * I(j)
            If EI <= 0 OrElse f(j) <= 0 Then Continue For
            T(j) = Math.Pow(EI / f(j), 0.2)
            Dim h As Double = Math.Max(He(j), 0)
            Dim flex As Double = cy * T(j) ^ 3 / EI + If(fixedHead, h ^ 3 / (12.0 * EI), h ^ 3 / (3.0 * EI))
            k(j) = 1.0 / flex
            If W(j) > 0 Then sumK += k(j) / W(j)
        Next
        Dx = 0
        If sumK <= 0 Then Exit Sub
        Dx = HLoad / sumK
        For j As Integer = 0 To n
            P(j) = k(j) * Dx
            Dim h As Double = Math.Max(He(j), 0)
            M(j) = cm * P(j) * T(j) + If(fixedHead, P(j) * h / 2.0, P(j) * h)
        Next
    End Sub

    ' Structural stress ratio of a pile: (|N|/A + |M|/S) over the allowable stress, Fy times the
    ' steel code's allowable-stress factor (SteelCode.Strength, as the wall checks take Fb).
    Public Function PileStressCheck_STR(ByVal StageIndex As Integer, ByRef Pile As SoilReinforcement.Support, ByVal Moment As Double, ByVal Axial As Double, ByRef Section As SummaryTableBuilder.DesignSection, ByVal Units As Integer, ByVal StoreResult As Boolean, ByVal SupportIndex As Integer, ByRef Model As CountryLookup.ProjectModel) As Double
        Dim A, S, Fall As Double
        PileSectionStress(Pile, Section, Units, Model, A, S, Fall)
        If A <= 0 OrElse S <= 0 OrElse Fall <= 0 Then Return 0
        Return (Math.Abs(Axial) / A + Math.Abs(Moment) / S) / Fall
    End Function

    ' Allowable moment of a pile under its axial force: what the allowable stress leaves after N/A,
    ' times the section modulus.
    Public Function PileStressCheck_FindMallow(ByVal StageIndex As Integer, ByRef Pile As SoilReinforcement.Support, ByRef Sections As List(Of StrutFunctions.StrutSection), ByVal Moment As Double, ByVal Axial As Double, ByRef Section As SummaryTableBuilder.DesignSection, ByVal Units As Integer, ByVal SupportIndex As Integer, ByRef Model As CountryLookup.ProjectModel) As Double
        Dim A, S, Fall As Double
        PileSectionStress(Pile, Section, Units, Model, A, S, Fall)
        If A <= 0 OrElse S <= 0 Then Return 0
        Return Math.Max(Fall - Math.Abs(Axial) / A, 0) * S
    End Function

    ' Area, section modulus and allowable stress of a pile section in the analysis units, scaled as
    ' GetPileSizeFromSupport scales its dimensions.
    Private Sub PileSectionStress(ByRef Pile As SoilReinforcement.Support, ByRef Section As SummaryTableBuilder.DesignSection, ByVal Units As Integer, ByRef Model As CountryLookup.ProjectModel, ByRef A As Double, ByRef S As Double, ByRef Fall As Double)
        Dim Ix, D, b, E As Double
        WallStressCalculator.GetPileSizeFromSupport(Pile, Ix, D, b, E, Units, Model)
        Dim Z As Double = BinaryResources.GetDouble(95)
        If Units >= BinaryResources.GetInt(3) Then Z = Model.GeneralInfo.LengthFactor
        Dim sec As SteelBeamXml.SteelBeamSection = Model.Corners(Pile.Index).BeamData
        A = sec.A / (Z * Z)
        S = If(D > 0, Ix / (D / 2.0), 0)
        Fall = sec.Fy * Z * Z * SteelCodes.CodeRecords(Section.MySteelCode).Strength
    End Sub

    ' The parts of the boring's layers between elevations yTop and yBot, top down: (layer index,
    ' top, bottom). Layers are indexed from 1; EL is the top of a layer.
    Private Function LayerSegments(ByRef Boring As BoringHelpers.Boring, ByVal yTop As Double, ByVal yBot As Double) As List(Of Double())
        Dim res As New List(Of Double())
        For i As Integer = 1 To Boring.Layers.Count - 1
            Dim t As Double = Math.Min(Boring.Layers(i).EL, yTop)
            Dim bt As Double = If(i < Boring.Layers.Count - 1, Boring.Layers(i + 1).EL, Double.NegativeInfinity)
            bt = Math.Max(bt, yBot)
            If t > bt Then res.Add(New Double() {i, t, bt})
        Next
        Return res
    End Function

    ' Vertical effective stress at elevation y below the ground at yGround: the layers' total unit
    ' weights less the water pressure below the stage's water level (WaterData.Z). With Limit, the
    ' stress stops growing below the critical depth of 20 diameters D.
    Private Function EffectiveStress(ByRef Boring As BoringHelpers.Boring, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Stage As StageListHelpers.StageSettings, ByVal yGround As Double, ByVal y As Double, ByVal Limit As Boolean, ByVal D As Double) As Double
        If Limit AndAlso D > 0 Then y = Math.Max(y, yGround - 20.0 * D)
        Dim sv As Double
        For Each seg As Double() In LayerSegments(Boring, yGround, y)
            sv += Soils(Boring.Layers(CInt(seg(0))).SoilTypeIndex).UnitWeightTotal * (seg(1) - seg(2))
        Next
        Dim wz As Double = Stage.WaterData.Z
        If wz > y Then sv -= Stage.WaterUnitWeight * (Math.Min(wz, yGround) - y)
        Return Math.Max(sv, 0)
    End Function

    ' Unit skin friction: the grout bond (BondConcreteWalls for a wall, Bond for a pile) when
    ' bonds are used and given; else alpha Su in undrained soil (API: alpha = 0.5 psi^-0.5, or
    ' 0.5 psi^-0.25 above psi = 1, at most 1, psi = Su/sv') and K sv' tan(2/3 phi) with
    ' K = 1 - sin(phi) in drained soil, plus the cohesion.
    Private Function UnitSkinFriction(ByRef Soil As EarthPressure.SoilLayer2, ByVal sv As Double, ByVal Bonds As Boolean, ByVal IsWall As Boolean) As Double
        If Bonds Then
            Dim bond As Double = If(IsWall, Soil.BondConcreteWalls, Soil.Bond)
            If bond > 0 Then Return bond
        End If
        If Soil.IsUndrained AndAlso Soil.UndrainedShearStrength > 0 Then
            Dim su As Double = Soil.UndrainedShearStrength
            Dim alpha As Double = 1.0
            If sv > 0 Then
                Dim psi As Double = su / sv
                alpha = Math.Min(1.0, If(psi <= 1.0, 0.5 * psi ^ -0.5, 0.5 * psi ^ -0.25))
            End If
            Return alpha * su
        End If
        Dim phi As Double = Soil.FrictionAngle * Math.PI / 180.0
        Return (1.0 - Math.Sin(phi)) * sv * Math.Tan(2.0 / 3.0 * phi) + Soil.Cohesion
    End Function

    ' Skin capacity over yHead..yTip (ground at yGround), per unit of the pile's axis: unit skin
    ' friction at the middle of each layer's part times its thickness times Perimeter.
    Private Function SkinCapacity(ByRef Boring As BoringHelpers.Boring, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Stage As StageListHelpers.StageSettings, ByVal yGround As Double, ByVal yHead As Double, ByVal yTip As Double, ByVal Perimeter As Double, ByVal Bonds As Boolean, ByVal IsWall As Boolean, ByVal Limit As Boolean, ByVal D As Double) As Double
        Dim q As Double
        For Each seg As Double() In LayerSegments(Boring, yHead, yTip)
            Dim soil As EarthPressure.SoilLayer2 = Soils(Boring.Layers(CInt(seg(0))).SoilTypeIndex)
            Dim sv As Double = EffectiveStress(Boring, Soils, Stage, yGround, (seg(1) + seg(2)) / 2.0, Limit, D)
            q += UnitSkinFriction(soil, sv, Bonds, IsWall) * (seg(1) - seg(2)) * Perimeter
        Next
        Return q
    End Function

    ' Unit tip resistance at yTip: 9 Su in undrained soil, else sv' Nq + c Nc with
    ' Nq = e^(pi tan phi) tan^2(45 + phi/2) and Nc = (Nq - 1) cot phi.
    Private Function TipResistance(ByRef Boring As BoringHelpers.Boring, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Stage As StageListHelpers.StageSettings, ByVal yGround As Double, ByVal yTip As Double, ByVal Limit As Boolean, ByVal D As Double) As Double
        If Boring.Layers.Count < 2 Then Return 0
        Dim soil As EarthPressure.SoilLayer2 = Soils(Boring.Layers(Boring.LayerIndexAtEL(yTip)).SoilTypeIndex)
        If soil.IsUndrained AndAlso soil.UndrainedShearStrength > 0 Then Return 9.0 * soil.UndrainedShearStrength
        Dim phi As Double = soil.FrictionAngle * Math.PI / 180.0
        Dim nq As Double = BearingCapacityFactors.Vesic_Nq(phi)
        Dim nc As Double = If(phi > 0, (nq - 1.0) / Math.Tan(phi), 5.14)
        Return EffectiveStress(Boring, Soils, Stage, yGround, yTip, Limit, D) * nq + soil.Cohesion * nc
    End Function

End Module
