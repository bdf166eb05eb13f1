' Builds the stress-point data used along one pile's axis. SetStressPointBasicProperties sizes
' every StressPoint array to nF+1 entries and calls SetStressPointMesh to place the points. It
' then fills pore pressure, effective and total vertical stress, soil, OCR, friction, cohesion and
' bond at each point. DrilledPile_AdjustSideForBonds can then replace cohesion and friction at
' rock points, and SetStressPointSHeffect turns SVeff, SL and OCR into lateral coefficients and
' effective horizontal stress. SetStressPointSurfaceAngles uses PileSurfaceIntersect and the
' stored friction to get Coulomb Ka and Kp, so the basic-properties step must run before these
' later ones.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Arrays indexed by i hold the value at mesh point i. The loop below fills them point by
        ''' point using the mesh positions, water model, boring and soil lookups.
        ''' </summary>
        Public Sub SetStressPointBasicProperties(ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring, ByVal nF As Integer,
                                           ByRef MyU As Integer,
                                           ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection,
                                           ByRef UseSoilBonds As Boolean,
                                           ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean,
                                           ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal ishelical As Boolean, ByRef HP As MOD_Helical.Helical_Pile, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults,
                                           ByVal OptionLimitSVEtoTopOfPile As Boolean, ByVal TopPileAngle As Double, ByRef P3 As CountryLookup.ProjectModel)

            ' ReDim without Preserve clears every earlier value, so results from a previous run
            ' cannot leak into this one.
            ReDim STRP.c(nF)
            ReDim STRP.X(nF), STRP.Y(nF), STRP.Z(nF)
            ReDim STRP.Vpile(nF), STRP.Omega(nF), STRP.NHsectionID(nF), STRP.HasExternalCasing(nF)
            ReDim STRP.percentageL(nF)
            ReDim STRP.Lid(nF), STRP.PER(nF), STRP.SHeff(nF), STRP.SVeff(nF), STRP.SVtot(nF)
            ReDim STRP.fr(nF)
            ReDim STRP.tf_shaft(nF), STRP.tf_down(nF), STRP.dyGlobal(nF), STRP.tf_shaftForTorque(nF), STRP.tf_cylinder(nF)
            ReDim STRP.q(nF)
            ReDim STRP.U(nF)
            ReDim STRP.SL(nF)
            ReDim STRP.OCR(nF)
            ' Preserve keeps any diameters and widths already stored up to the new bound, unlike
            ' the arrays above.
            ReDim Preserve STRP.D_Shaft(nF), STRP.D_FINS(nF), STRP.D_Cylinder(nF), STRP.xWidth(nF), STRP.yWidth(nF)
            ReDim STRP.MyXML(nF)
            ReDim STRP.PYpileRES(nF)
            ReDim STRP.AxialSpring(nF)
            ReDim STRP.AxialSpringTension(nF)
            ReDim STRP.MySurfaceAng(nF)
            ReDim STRP.KaLat(nF), STRP.KhLat(nF), STRP.KpLat(nF)
            ReDim STRP.N60(nF)
            ReDim STRP.N60(nF), STRP.N60_NotDepthCorrected(nF), STRP.Nspt(nF), STRP.N10(nF)
            ReDim STRP.dz_soil(nF)
            ReDim STRP.uWaveX(nF), STRP.uWaveY(nF), STRP.uFlowX(nF), STRP.uFlowY(nF)
            ReDim STRP.FRADIAL(nF)

            ' tempDi is 1 / ConvC in both unit branches, so dividing cohesion by it multiplies by
            ' ConvC; with ConvC 0.5, a cohesion of 100 becomes 50.
            Dim tempDi As Double = 1000
            Dim LenConvF As Double
            If MyU = 1 Then
                tempDi = 1 / DS.ProjectInfo.ConvC
                LenConvF = 0.144
            Else
                tempDi = 1 / DS.ProjectInfo.ConvC
                LenConvF = DS.ProjectInfo.ConvC
                If MyU = 5 Then
                    LenConvF = LenConvF * 10000
                End If
            End If
            Dim Ang As Double
            Ang = HP.Angle * Math.PI / 180

            ' The mesh must exist before the loop, because every water, stress and soil lookup
            ' below reads X and Z of the point.
            SetStressPointMesh(STRP, nF, HP, TopPileAngle)

            'SET UP THE TOP OF DRIVEN PILE WATER MODEL
            Dim SVEatTop As Double
            Dim tw As Double
            Dim i As Integer
            Dim NHid As Integer

            Dim WaterSurfaceAtPile_z As Double
            WaterSurfaceAtPile_z = ModMain.Y_SurfaceGeneral(MyN, HP.X, DS)

            'DET_PURE SOIL LATERAL STRESS NEAR GL.
            '******************************************************
            If OptionLimitSVEtoTopOfPile = True Then
                'Use the Effective SVE at HP Pile Top
                i = 0
                ' When the option is set, the effective vertical stress at point 0, the pile head,
                ' is subtracted from every point. With 20 at the head and 50 at a point, SVeff
                ' there is 30. Otherwise SVEatTop stays 0.
                tw = MODwater.Water_EL(MyN, STRP.X(i), DS, NHid)
                Dim uWater As Double = MODwater.Water_UatXYZ(MyN, DS, STRP.X(i), STRP.Z(i), 0, DS.ProjectInfo)
                SVEatTop = ModMain.SVE(MyN, STRP.X(i), STRP.Z(i), tw, uWater, MyB, False, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False, P3)
            End If

            ' Any exception ends the loop and is swallowed, so that point and all later ones keep
            ' the cleared values from the ReDim above.
            Try
                For i = 0 To nF
                    Dim zb As Double

                    'new 3/21/2003
                    STRP.N60_NotDepthCorrected(i) = -1 '3.17.2003 !!! 
                    ' Each point gets its own formula builder, which later steps such as the
                    ' Salman rock check receive for this point.
                    STRP.MyXML(i) = New FormulaFormatting.FractionBuilder

                    'DET_WATER_AND_EFF_VERTICAL STRESS
                    'w density of water
                    'zb ground level (DO NOT USE OTHERWISE)
                    'Sve effective vertical soil pressure

                    zb = STRP.Z(i)
                    tw = MODwater.Water_EL(MyN, STRP.X(i), DS, NHid)
                    Dim tempU As Double = MODwater.Water_UatXYZ(MyN, DS, STRP.X(i), STRP.Z(i), 0, DS.ProjectInfo) 'new in V16.4

                    STRP.U(i) = tempU
                    If UseCustomLineMode = True Then
                        ' In custom line mode the equivalent boring at this X is generated before
                        ' the stress and soil lookups for the same point.
                        DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(i), DS, MyB, MySoils, P3)
                    End If

                    'PERFORMS MAIN TASKS HERE****************************
                    STRP.SVeff(i) = ModMain.SVE(MyN, STRP.X(i), STRP.Z(i), tw, tempU, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False, P3) - SVEatTop
                    ' Total vertical stress is the effective stress plus the pore pressure found
                    ' for this point.
                    STRP.SVtot(i) = STRP.SVeff(i) + tempU

                    'PERFORMS MAIN TASKS HERE****************************
                    STRP.SL(i) = ModMain.SoilAt_XYZ(MyN, STRP.X(i), STRP.Z(i), DS, MyB, MySoils, tempUserCode, False, False, UseSlopeCodeB, False, P3)
                    ' If no layer index is found (negative), OCR falls back to 1.
                    Dim bi As Integer = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), DS.Stages(MyN), MyB, DS, False)
                    If bi >= 0 Then
                        STRP.OCR(i) = MyB.OCR(bi)
                    Else
                        STRP.OCR(i) = 1
                    End If

                    STRP.fr(i) = STRP.SL(i).FrictionAngle
                    STRP.c(i) = STRP.SL(i).Cohesion / tempDi
                    '##4-27-05
                    STRP.q(i) = Math.Max(STRP.SL(i).Bond, 0)
                Next
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Returns an integer geometry code. Helical piles give 0. H sections (type 3) give 5 when
        ''' the beam type is 0; otherwise they give 0, or 5 with plug condition 0, or 6 when
        ''' tapered. Cylinder sections (type 4) give 1. Any other section gives 2 when its external
        ''' material is 1 and 0 otherwise.
        ''' </summary>
        Function ReturnNorlundPileType(ByRef NHsectionID As Integer, ByRef IsTaperedB As Boolean, ByRef HP As MOD_Helical.Helical_Pile)

            Dim Fstatic_Geometry As Integer

            If HP.IsHelical = True Then
                Fstatic_Geometry = 0
            Else
                Select Case ModMain.NonHelicalSections(NHsectionID).SectionType
                    Case 3 'H pile section
                        If ModMain.NonHelicalSections(NHsectionID).getSteelBeamType() = 0 Then
                            Fstatic_Geometry = 5
                        Else
                            Fstatic_Geometry = 0
                            If HP.PileTipPlugCondition = 0 Then
                                Fstatic_Geometry = 5
                            End If
                            ' The taper check comes after the plug check, so a tapered H pile with
                            ' plug condition 0 returns 6, not 5.
                            If IsTaperedB = True Then
                                Fstatic_Geometry = 6
                            End If
                        End If
                    Case 4 'CYL pile
                        Fstatic_Geometry = 1
                    Case Else
                        If ModMain.NonHelicalSections(NHsectionID).getExternalMaterial() = 1 Then
                            Fstatic_Geometry = 2  'concrete fillec pipe
                        Else
                            Fstatic_Geometry = 0
                        End If
                End Select
            End If

            Return Fstatic_Geometry

        End Function

        ''' <summary>
        ''' Only for install methods 1, 3 and 5 and only at points whose soil type is 5, this
        ''' replaces cohesion with a rock side resistance chosen by HA.DrilledPile_MethodSideRock
        ''' and sets friction to 0. It does so only when the pile segment at that point has external
        ''' material 1.
        ''' </summary>
        Public Sub DrilledPile_AdjustSideForBonds(ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring, ByVal nF As Integer,
                                           ByRef MyU As Integer,
                                           ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection,
                                           ByRef UseSoilBonds As Boolean,
                                           ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean,
                                           ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HP As MOD_Helical.Helical_Pile)
            Dim i As Integer
            Dim ubound As Integer = STRP.X.GetUpperBound(0)
            Dim LenConvF As Double


            If HP.PileInstallMethod = 3 Or HP.PileInstallMethod = 1 Or HP.PileInstallMethod = 5 Then


                ' LenConvF converts Bond into cohesion units for cases 1 and 4: 0.144 when MyU is
                ' 1, otherwise ConvC, multiplied by 10000 when MyU is 5 (ConvC 0.5 gives 5000).
                If MyU = 1 Then
                    LenConvF = 0.144
                Else
                    LenConvF = DS.ProjectInfo.ConvC
                    If MyU = 5 Then
                        LenConvF = LenConvF * 10000
                    End If
                End If

                For i = 0 To ubound

                    ' Distance is measured from the pile start along the mesh, and it selects
                    ' which length segment of HP.Li holds the point.
                    Dim zDepthFromPileStart As Double = StressPointDistanceFromStart(i, STRP)

                    Dim c As Integer
                    Dim PileIndex As Integer
                    ' The first segment whose isWithIn accepts the distance wins. PileIndex is
                    ' declared in the loop without an initializer, so in VB it keeps the previous
                    ' point's value when none matches, or 0 on the first point.
                    For c = 1 To HP.Li.Count 'test for pile length
                        If HP.Li(c - 1).isWithIn(zDepthFromPileStart) Then
                            PileIndex = c - 1
                            Exit For
                        End If
                    Next c


                    'set the rock type sides if it is a drilled pile 
                    If STRP.SL(i).SoilType = 5 Then 'rock
                        ' IsRockType is likewise not reset per point, so an external material code
                        ' other than 0, 1 or 2 keeps the value from the previous rock point.
                        Dim IsRockType As Boolean
                        If ModMain.NonHelicalSections(HP.Li(PileIndex).NonHelicalIndex).getExternalMaterial() = 0 Then   'have a drilled shaft steel casing 
                            IsRockType = False
                        ElseIf ModMain.NonHelicalSections(HP.Li(PileIndex).NonHelicalIndex).getExternalMaterial() = 2 Then   'have a drilled shaft steel, any other material
                            IsRockType = False
                        ElseIf ModMain.NonHelicalSections(HP.Li(PileIndex).NonHelicalIndex).getExternalMaterial() = 1 Then   'have a steel pile with a concrete filler
                            IsRockType = True
                        End If

                        If IsRockType = True Then
                            ' Case 0 leaves c and fr as SetStressPointBasicProperties set them.
                            Select Case HA.DrilledPile_MethodSideRock
                                'MethodSideRocks As Integer '  0: existing Fs  - old 1: qs*Fs  2: FHWA Rock Eq  3: Glodstein et al. Rock Eq.  4.Salman Equation
                                Case 0
                                    'do nothing
                                Case 1 'this is the difault process
                                    IsRockType = True
                                    ' Side resistance is carried entirely by c: bond times the
                                    ' length factor, with friction zeroed.
                                    STRP.c(i) = STRP.SL(i).Bond * LenConvF 'per design commentary
                                    STRP.fr(i) = 0
                                Case 2
                                    IsRockType = True
                                    Dim DP As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS

                                    Dim RockQu As Double = STRP.SL(i).RockQu
                                    ' The FHWA rock side value comes from the unconfined strength,
                                    ' the HA C factor, RQD and whether joints are open.
                                    Dim FSnSide As Double = DP.FHWA_Rock_Fsn(RockQu, HA.DrilledPile_Cfactor_Rock, MOD_3D_Project.Project3D.GeneralInfo, STRP.SL(i).RQD, STRP.SL(i).Rock_JointsOpen)
                                    STRP.c(i) = FSnSide
                                    STRP.fr(i) = 0

                                Case 3
                                    'find Goldstein et al sides 1999.
                                    '18.3*(rock_cu/Fc)^0.5 <= 1.12
                                    IsRockType = True
                                    Dim DP As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
                                    Dim RockQu As Double = STRP.SL(i).RockQu
                                    ' Concrete strength defaults to Concrete(0) and is replaced by
                                    ' the point's section concrete when one exists. NHsectionID is
                                    ' filled only by SetStressPointSHeffect and holds 0 before it
                                    ' runs, and a failing lookup keeps the default.
                                    Dim concreteFc As Double = ModMain.Concrete(0).Fc
                                    Try
                                        Dim tempConcSection As SectionModule.ConcreteSection = ModMain.NonHelicalSections(STRP.NHsectionID(i)).GetConcreteSection()
                                        If tempConcSection IsNot Nothing Then
                                            concreteFc = ModMain.Concrete(tempConcSection.ConcMatIndex).Fc
                                        Else
                                            'leave as default
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Dim FSnSide As Double = DP.FHWA_1999_RockQside(STRP.SL(i).RQD, RockQu, concreteFc, STRP.SL(i).Rock_JointsOpen, MOD_3D_Project.Project3D.GeneralInfo)
                                    STRP.c(i) = FSnSide
                                    STRP.fr(i) = 0

                                Case 4
                                    ' Case 4 starts from the bond value and replaces it only when
                                    ' the Salman result is non-negative, so a negative return
                                    ' keeps bond times LenConvF.
                                    STRP.c(i) = STRP.SL(i).Bond * LenConvF 'per design commentary
                                    STRP.fr(i) = 0

                                    'check Salman Eq.
                                    Dim SalmanSide As Double = TXDOTpileCap.Fs_RockSalman2024FromQu(STRP.SL(i), STRP.SL(i).RQD, STRP.SL(i).REC, MOD_3D_Project.Project3D.GeneralInfo, STRP.MyXML(i),
                                                                                               HA.SalmanDontLimitTCPto2INCH)
                                    If SalmanSide >= 0 Then
                                        STRP.c(i) = SalmanSide
                                    End If
                                    'done with Salman Eq.

                            End Select
                        End If

                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Spaces nF+1 points evenly from the head over L = Lfix + Lfree. Z drops by L·sin(Angle),
        ''' and the horizontal part L·cos(Angle) is split between X and Y by TopPileAngle. With L
        ''' 10, nF 5 and Angle 90, Z steps by 2 while X and Y stay at the head. The division by nF
        ''' expects nF of at least 1.
        ''' </summary>
        Public Sub SetStressPointMesh(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef nF As Integer, ByRef HP As MOD_Helical.Helical_Pile, ByVal TopPileAngle As Double)

            'calculate in global coordinates  

            Dim L As Double = HP.Lfix + HP.Lfree
            Dim ang As Double = HP.Angle * Math.PI / 180
            Dim AngTop As Double = TopPileAngle * Math.PI / 180

            STRP.X(0) = HP.X
            STRP.Z(0) = HP.Z
            STRP.Y(0) = HP.Y

            'Rev 16.3.1 below X,y,z of deep points
            Dim i As Integer
            For i = 0 To nF
                STRP.X(i) = STRP.X(0) - L * Math.Cos(ang) * Math.Cos(AngTop) * i / nF
                STRP.Z(i) = STRP.Z(0) - L * Math.Sin(ang) * i / nF
                STRP.Y(i) = STRP.Y(0) - L * Math.Cos(ang) * Math.Sin(AngTop) * i / nF
            Next


            ' Snaps one point to the exact free-length distance. With L 10, nF 5 and Lfree 3, the
            ' distances are 2 then 4; the tie |4-3| = |2-3| goes to point 2, which moves to
            ' distance 3, leaving uneven spacing.
            If HP.Lfree > 0 Then
                Dim d0 As Double
                Dim d1 As Double
                'determine free length point
                For i = 1 To nF
                    d1 = Math.Sqrt((STRP.X(i) - STRP.X(0)) ^ 2 + (STRP.Y(i) - STRP.Y(0)) ^ 2 + (STRP.Z(i) - STRP.Z(0)) ^ 2)
                    ' An exact hit, or a first point already past Lfree at i = 1, leaves the mesh
                    ' unchanged, because point 0 is the head and is never moved.
                    If d1 = HP.Lfree Then Exit Sub 'no adjustment required 
                    If d1 > HP.Lfree Then
                        'determine which point is closer to free length
                        If i <= 1 Then Exit Sub
                        Dim myi As Integer
                        If Math.Abs(d1 - HP.Lfree) <= Math.Abs(d0 - HP.Lfree) Then
                            myi = i
                        Else
                            myi = i - 1
                        End If
                        'adjust this point
                        STRP.X(myi) = STRP.X(0) - HP.Lfree * Math.Cos(ang) * Math.Cos(AngTop)
                        STRP.Z(myi) = STRP.Z(0) - HP.Lfree * Math.Sin(ang)
                        STRP.Y(myi) = STRP.Y(0) - HP.Lfree * Math.Cos(ang) * Math.Sin(AngTop)
                        Exit Sub
                    End If
                    ' d0 keeps the previous point's distance for the closeness comparison.
                    d0 = d1
                Next
            End If 'there is a freelength


        End Sub

        Public Sub ResetPYpileResults(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal nF As Integer)
            ' Clears the p-y results to nF+1 empty entries without touching the other arrays.
            ReDim STRP.PYpileRES(nF)
        End Sub

        ''' <summary>
        ''' For each point this sets pile geometry: for helical piles, displaced volume and casing
        ''' True; for others, section ID, casing, length share, Lid, perimeter, Omega, volume and
        ''' the geometry code. It then asks Set_StressPointLateralStress_K for Kh and sets SHeff =
        ''' SVeff × Kh. It reads SL, SVeff and OCR, so SetStressPointBasicProperties must run first.
        ''' </summary>
        Public Sub SetStressPointSHeffect(ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring,
                                    ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection,
                                    ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean,
                                    ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal ishelical As Boolean, ByRef SPTindex As Integer, ByRef HP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef DCPindex As Integer)
            '*ADJUST LATERAL EARTH PRESSURE AT EVERY POINT ALONG PILE BASED UPON HYPERBOLCI SHAPE FUNCTION
            '*PERFOMS A SERIES OF CALCULATIONS TO DETERMINE EFFECTIVE LATERAL EARTH PRESSURE AT POINT
            '*REM "DEFINE DEPTH OF POINT, AND SOIL AT POINT
            '*ADJUST ALONG 3/4 OF TOTAL PILE LENGTH CENTERED BETWEEN OD AND HELIX
            '*REM "USE SPT ADJUSTED TO 60%

            Dim zb As Double, tw As Double, DepthLayerFromPoint As Double
            Dim i As Integer, ubound As Integer
            Dim NHid As Integer
            Dim Fstatic_Geometry As Integer
            Dim Ltapered_B As Boolean

            Dim WaterSurfaceAtPile_z As Double
            WaterSurfaceAtPile_z = ModMain.Y_SurfaceGeneral(MyN, HP.X, DS)

            Dim tlayer As Integer

            Dim EnclosedB() As Boolean
            Dim EnclosedBMultiplier() As Double

            ' The casing flag per section is computed once and indexed by NHsectionID. Sections
            ' without a concrete section count as not enclosed.
            If ishelical = False Then
                ReDim EnclosedB(ModMain.NonHelicalSections.Count - 1)
                For i = 0 To ModMain.NonHelicalSections.Count - 1
                    Dim CSection As SectionModule.ConcreteSection
                    CSection = ModMain.NonHelicalSections(i).GetConcreteSection()
                    If CSection IsNot Nothing Then
                        EnclosedB(i) = CSection.HasExternalCasing()
                    Else
                        EnclosedB(i) = False
                    End If
                Next
            End If

            'cycle through all points
            ubound = STRP.Z.GetUpperBound(0)
            For i = 0 To ubound

                ' Depth is taken below the surface elevation at the pile head's X, not at each
                ' point's X: surface 100 and Z 92 give 8.
                DepthLayerFromPoint = WaterSurfaceAtPile_z - STRP.Z(i)

                tlayer = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), DS.Stages(MyN), MyB, DS, False)

                If ishelical = True Then

                    STRP.Vpile(i) = setSoilDisplacedVolumeV(STRP, i, False, DS.ProjectInfo)
                    STRP.HasExternalCasing(i) = True

                Else 'used for non-helical piles

                    STRP.NHsectionID(i) = setNHsectionIDS(STRP, i, DS.ProjectInfo, HP)
                    STRP.HasExternalCasing(i) = EnclosedB(STRP.NHsectionID(i))
                    STRP.percentageL(i) = setPercentagesL(STRP, i, DS.ProjectInfo, HP)
                    STRP.Lid(i) = setLid(STRP, i, HP.PileTipIsPlugged, DS.ProjectInfo, HP)
                    STRP.PER(i) = setPerimeterNH(STRP, i, DS.ProjectInfo, HP)
                    STRP.Omega(i) = setOmegaNH(STRP, i, DS.ProjectInfo, HP)
                    STRP.Vpile(i) = setSoilDisplacedVolumeVNH(STRP, i, HP.PileTipIsPlugged, DS.ProjectInfo, HP)

                    ' Declared in the loop without an initializer, PileTapered_B is not reset.
                    ' Once one point has Omega > 0, later points also pass True.
                    Dim PileTapered_B As Boolean
                    If STRP.Omega(i) > 0 Then PileTapered_B = True

                    ' For helical piles Fstatic_Geometry is never assigned and stays 0, the same
                    ' code ReturnNorlundPileType gives helical piles.
                    Fstatic_Geometry = ReturnNorlundPileType(STRP.NHsectionID(i), PileTapered_B, HP)

                End If

                'All available methods are used in formulation below
                'soil lateral stress

                'Rev 15.21.1 Set_StressPointLateralStress_K(ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef MyB As MOD_BoringClass.Boring, ByRef Soil_Layer_ID As Integer, ByRef SMYsoil As EarthPressure.SoilLayer2, ByRef Soil_N60 As Double, ByRef Ltotal As Double, ByRef SHL As Double, ByRef Vpile As Double, ByRef Omega As Double, ByRef Fstatic_Geometry As Integer, ByRef SPTindex As Integer, ByRef OCR As Double, ByRef SVE As Double, ByRef N60_RawSPT As Double, ByRef HP As MOD_Helical.Helical_Pile) As Double
                STRP.KhLat(i) = Set_StressPointLateralStress_K(HA, MyB, tlayer, STRP.SL(i), STRP.N60(i), DepthLayerFromPoint, STRP.Vpile(i), STRP.Omega(i), Fstatic_Geometry, SPTindex,
                                                               STRP.OCR(i), STRP.SVeff(i), STRP.N60_NotDepthCorrected(i), HP, STRP.HasExternalCasing(i), DCPindex)

                ' An effective vertical stress of 40 with Kh 0.8 gives SHeff 32.
                STRP.SHeff(i) = STRP.SVeff(i) * STRP.KhLat(i)
            Next

        End Sub

        ''' <summary>
        ''' LookLeft is +1 or -1 and mirrors every horizontal offset and angle sign, so one routine
        ''' serves both sides of the pile.
        ''' </summary>
        Public Sub SetStressPointSurfaceAngles(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                         ByRef OptLookLeft As Boolean, ByRef HP As MOD_Helical.Helical_Pile)
            'Calculate soil surface angle

            '   6/26/2006 - NEW BETA ANGLE CALC (ADDITIONALLY 1/29/2015 - now using .76*Lfix when HC<0.75 to better fit buried anchors
            Dim LookLeft As Double = 1

            If OptLookLeft Then
                LookLeft = -1
            End If

            Dim Z As Double = 0
            Dim beta_S As Double
            Dim BetaRes As Double
            ' With Angle 60, beta_S is 120 and BetaRes 60; looking left swaps them to 60 and 120
            ' before they are converted to radians.
            beta_S = 180 - HP.Angle
            BetaRes = HP.Angle

            If OptLookLeft Then
                beta_S = 180 - beta_S
                BetaRes = 180 - BetaRes
            End If

            beta_S = beta_S * (Math.PI / 180)   '# beta is always positive - '*P vert = P hor / tan(beta_s)
            BetaRes = BetaRes * (Math.PI / 180)


            'from pile intersect
            Dim GRDINT As System.Drawing.Point
            GRDINT = PileSurfaceIntersect(MyN, DS, HP)

            Dim Xps As Double, Xms As Double
            Dim alpha_S As Double

            '#cycle through all points
            Dim i As Integer
            For i = 0 To STRP.MySurfaceAng.GetUpperBound(0)
                '#for positive look LLP_right(Lans)

                Xps = GRDINT.X + LookLeft * 0.1
                ' A fixed 0.1 offset on each side of the intersection is used when the point has
                ' neither effective vertical stress nor cohesion.
                Xms = GRDINT.X - LookLeft * 0.1

                If STRP.SVeff(i) > 0 Or STRP.c(i) > 0 Then
                    ' Otherwise the offset grows linearly with depth below the intersection. The
                    ' friction value is read at index MyN, the same for every point.
                    Xps = GRDINT.X + LookLeft * (GRDINT.Y - STRP.Z(i)) * Math.Tan(Math.PI / 4 - STRP.fr(MyN) / 2)
                    Xms = GRDINT.X - LookLeft * (GRDINT.Y - STRP.Z(i)) * Math.Tan(Math.PI / 4 - STRP.fr(MyN) / 2)
                End If

                ' The slope on the LookLeft side is stored with its sign adjusted; the opposite
                ' side's slope becomes alpha_S for Ka.
                STRP.MySurfaceAng(i) = LookLeft * DS.ReturnSurfaceAngleAtX(MyN, GRDINT.X, Xps)
                Dim MyAng As Double = DS.ReturnSurfaceAngleAtX(MyN, GRDINT.X, Xms)
                alpha_S = -LookLeft * MyAng

                ' Ka uses the pile direction BetaRes and the opposite-side slope; Kp uses the
                ' stored surface angle and beta_S.
                STRP.KaLat(i) = MODsoils.Coulomb_Ka(STRP.fr(MyN) * Math.PI / 180, BetaRes, alpha_S, 0, True, False)
                'Rev 15.11.1 '*Kp(i) = Coulomb_Kp(fr(MyN) * pi / 180, Sngs.MySurfaceAng(i), beta_S)

                STRP.KpLat(i) = MODsoils.Coulomb_Kp(STRP.fr(MyN) * Math.PI / 180, STRP.MySurfaceAng(i), beta_S, 0, True, False, 0, 0)
            Next i
            'END BETA ANGLE CALCULATION *******************


        End Sub

        ''' <summary>
        ''' System.Drawing.Point stores Integer coordinates, so the returned intersection is rounded
        ''' to whole numbers (an X of 12.6 becomes 13).
        ''' </summary>
        Public Function PileSurfaceIntersect(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HP As MOD_Helical.Helical_Pile) As Point
            Dim A As System.Drawing.Point
            Dim Y As Double, M As Double

            '4/17/2006 - this addresses vertical piles but division by zero in below with cos(AN)
            If Math.Round(Math.Cos(HP.Angle * Math.PI / 180), 3) = 0 Then 'vertical or close to vertical - NOTE: now finding closest side if outside of piles with 4.4.2008
                A.X = HP.X
                Y = ModMain.Y_SurfaceGeneral(MyN, A.X, DS)
                A.Y = Y
            Else
                M = Math.Tan(HP.Angle * Math.PI / 180)
                ' Otherwise the line through the head with slope tan(Angle) is intersected with
                ' the stage surface, and the result is written into A.
                ModMain.Find_Line_StageIntersection(True, HP.X, HP.Z, M, DS.Stages(MyN), A.X, A.Y)
            End If

            Return A
        End Function

    End Class

End Module
