''' <summary>
''' Models a pile settlement acceptance criterion as a straight load–settlement line: a fixed offset
''' built from plate and shaft diameters, plus the load divided by the pile's axial stiffness.
''' Preset routines fill the coefficients for five named criteria and rescale length terms for the
''' active unit system. The PY-graph routines work out a plate diameter, a shaft diameter and an
''' axial stiffness from a helical or non-helical pile. They then evaluate the line through
''' ReturnYatP at zero load and at the ultimate load. Array helpers add, delete and copy criteria.
''' XML routines persist lists keyed by index, with an upper-bound count that must come before the
''' entries, and shared lookups map the type constants 0 to 36 to codes, descriptions and a legacy
''' flag.
''' </summary>
Module MOD_Pile_Settlement_Acceptance
    Public Class PileSettlementAcceptance
        Public Name As String
        'If used to give a y = ax + d*bP + d*bS + P/Kpile
        ' where y is the settlement in cm if input is in cm but in inches if input is in inches
        ' term might be needed to be worked out for metric system for conversion
        Public a As Double
        ''' <summary>
        ''' Multiplies the plate diameter passed to ReturnYatP as Dp, so it is a ratio with no units
        ''' of its own; the presets set 0.1 or 0.
        ''' </summary>
        Public bP As Double
        Public mEL As Double
        ''' <summary>
        ''' Multiplies the shaft diameter passed to ReturnYatP as Ds; Davisson sets 1/120, so a
        ''' shaft of 12 adds 0.1 to the offset.
        ''' </summary>
        Public bS As Double
        ''' <summary>
        ''' Chooses which plate diameter the helical SetPYgraph passes on: 0 averages all plates, 1
        ''' takes the first plate, 2 takes the largest; any other value leaves that diameter at 0.
        ''' </summary>
        Public DplateType As Integer
        Public DetermineLoad As Boolean
        Public IsUltimateCriterion As Boolean
        ' This variable tells us if the criterion must be taken into account for the computation of the ultimate pile capacity as the minimum of the resistance , or just taken to compute a settlement. Usually it is taken for the pile capacity
        ' Especially for Proof Pile Settlement At this load.
        Public IsActive As Boolean
        ' This variable tells us if this criteria must be considered at the moment of obtaining the deformation and the capacity.
        Public IsVisible As Boolean
        ''' <summary>
        ''' When True, ReturnYatP caps the diameter-based offset (a + bP*Dp + bS*Ds) at
        ''' MaxNetSettlement before adding the elastic term P/Kpile.
        ''' </summary>
        Public HasMaxNetSettlement As Boolean
        Public MaxNetSettlement As Double
        ''' <summary>
        ''' The TYPE constants run contiguously from 0 to 36, and every shared lookup loop below
        ''' iterates 0 To TYPE_DOUBLE_TANGENT. A new type must keep that range contiguous, or those
        ''' loop bounds must change.
        ''' </summary>
        Public Const TYPE_ELASTIC = 0
        Public Const TYPE_ICC_AC358 = 1
        Public Const TYPE_DAVISSON = 2
        Public Const TYPE_NYC_Helical_2011_011 = 3
        Public Const TYPE_BUTLER_HOY = 4
        Public Const TYPE_NOT_DEFINED = 5
        ' New criteria added for FDOT files compatibility
        Public Const TYPE_AASHTO = 6
        Public Const TYPE_AASHTO_FDOT = 7
        Public Const TYPE_BOCA = 8
        Public Const TYPE_BRINCH_HANSEN_80 = 9
        Public Const TYPE_BRINCH_HANSEN_90 = 10
        Public Const TYPE_CHIN = 11
        Public Const TYPE_CURVATURE = 12
        Public Const TYPE_FDOT = 13
        Public Const TYPE_FULLER_HOY = 14
        Public Const TYPE_FHWA = 15
        Public Const TYPE_HANSEN = 16
        Public Const TYPE_HOUSEL = 17
        Public Const TYPE_LATERAL_LOAD = 18
        Public Const TYPE_LOG_LOG = 19
        Public Const TYPE_MAZURKIEWICZ = 20
        Public Const TYPE_MAXIMUM_CURVATURE = 21
        Public Const TYPE_MODIFIED_DAVISSON = 22
        Public Const TYPE_MAXIMUM_LOAD = 23
        Public Const TYPE_NA = 24
        Public Const TYPE_OTHER = 25
        Public Const TYPE_PLUNGING = 26
        Public Const TYPE_SLOPE_TANGENT = 27
        Public Const TYPE_TANGENT = 28
        Public Const TYPE_TERZAGHI_1_INCH = 29
        Public Const TYPE_10_PERCENT_PILE_DIAMETER = 30
        Public Const TYPE_UNKNOWN = 31
        Public Const TYPE_USACE = 32
        Public Const TYPE_VESIC = 33
        Public Const TYPE_DEBEER = 34
        Public Const TYPE_DECOURT = 35
        Public Const TYPE_DOUBLE_TANGENT = 36
        ''' <summary>
        ''' When True, ReturnYatP drops the whole offset and returns only P/Kpile; mSlope holds the
        ''' slope value that ModifyStandarUnits rescales along with the lengths.
        ''' </summary>
        Public DefineFromSlope As Boolean
        Public mSlope As Double
        ''' <summary>
        ''' Stored, copied and written to or read from XML by this class; it starts at 0, which is
        ''' also the value of MaxLoadTestCriteria_UNK.
        ''' </summary>
        Public MaxLoadTestCriteriaCode_FHWADFLT2 As Integer = 0
        Public MyColor As Color
        ''' <summary>
        ''' The three MaxLoadTestCriteria groups run in parallel, pairing each number with a code
        ''' string and a description string under the same suffix.
        ''' </summary>
        Public Const MaxLoadTestCriteria_UNK = 0
        Public Const MaxLoadTestCriteria_10percentD = 1
        Public Const MaxLoadTestCriteria_12mmD = 2
        Public Const MaxLoadTestCriteria_150DL = 3
        Public Const MaxLoadTestCriteria_200DL = 4
        Public Const MaxLoadTestCriteria_25mmD = 5
        Public Const MaxLoadTestCriteria_50mmD = 6
        Public Const MaxLoadTestCriteria_5percentD = 7
        Public Const MaxLoadTestCriteria_DL = 8
        Public Const MaxLoadTestCriteria_LFC = 9
        Public Const MaxLoadTestCriteria_OTH = 10
        Public Const MaxLoadTestCriteria_OTH2 = 11
        Public Const MaxLoadTestCriteria_UC = 12

        Public Const MaxLoadTestCriteriaCode_UNK As String = "UNK"
        Public Const MaxLoadTestCriteriaCode_10percentD As String = "10percentD"
        Public Const MaxLoadTestCriteriaCode_12mmD As String = "12mmD"
        Public Const MaxLoadTestCriteriaCode_150DL As String = "150DL"
        Public Const MaxLoadTestCriteriaCode_200DL As String = "200DL"
        Public Const MaxLoadTestCriteriaCode_25mmD As String = "25mmD"
        Public Const MaxLoadTestCriteriaCode_50mmD As String = "50mmD"
        Public Const MaxLoadTestCriteriaCode_5percentD As String = "5percentD"
        Public Const MaxLoadTestCriteriaCode_DL As String = "DL"
        Public Const MaxLoadTestCriteriaCode_LFC As String = "LFC"
        Public Const MaxLoadTestCriteriaCode_OTH As String = "OTH"
        Public Const MaxLoadTestCriteriaCode_OTH2 As String = "OTH2"
        Public Const MaxLoadTestCriteriaCode_UC As String = "UC"


        Public Const MaxLoadTestCriteriaDesc_UNK As String = "Unknown"
        Public Const MaxLoadTestCriteriaDesc_10percentD As String = "10% Pile Diameter Displacement"
        Public Const MaxLoadTestCriteriaDesc_12mmD As String = "0.5 inch (12mm) Displacement"
        Public Const MaxLoadTestCriteriaDesc_150DL As String = "150% Design Load"
        Public Const MaxLoadTestCriteriaDesc_200DL As String = "200% Design Load"
        Public Const MaxLoadTestCriteriaDesc_25mmD As String = "1 inch (25mm) Displacement"
        Public Const MaxLoadTestCriteriaDesc_50mmD As String = "2 inch (50 mm) Displacement"
        Public Const MaxLoadTestCriteriaDesc_5percentD As String = "5% Pile Diameter Displacement"
        Public Const MaxLoadTestCriteriaDesc_DL As String = "Design Load"
        Public Const MaxLoadTestCriteriaDesc_LFC As String = "Load Frame Capacity"
        Public Const MaxLoadTestCriteriaDesc_OTH As String = "Other"
        Public Const MaxLoadTestCriteriaDesc_OTH2 As String = "Other 2"
        Public Const MaxLoadTestCriteriaDesc_UC As String = "Ultimate Capacity"

        ''' <summary>
        ''' The constructor leaves bS, MaxNetSettlement, mSlope, HasMaxNetSettlement,
        ''' DefineFromSlope and MyColor at their .NET defaults. Use SetFrom_Elastic for a fully
        ''' initialised elastic criterion.
        ''' </summary>
        Public Sub New()
            a = 0
            bP = 0
            Me.mEL = 1
            Name = "Elastic"
            DplateType = 0
            DetermineLoad = False
            IsUltimateCriterion = False
            IsActive = True
            IsVisible = True
        End Sub

        ''' <summary>
        ''' Replaces the caller's array, passed ByRef, with a new two-element array. Index 0 gets
        ''' the Elastic preset and index 1 gets ICC-AC358, because the loop index doubles as the
        ''' TYPE value passed to SetCriteria.
        ''' </summary>
        Public Sub SetDefaultCriteria(ByRef PS() As PileSettlementAcceptance, ByRef MyU As Integer)
            PS = New PileSettlementAcceptance(2 - 1) {}
            Dim i As Integer
            For i = 0 To 1
                PS(i) = New PileSettlementAcceptance()
                PS(i).SetCriteria(i, MyU)
            Next
        End Sub

        ''' <summary>
        ''' Dispatches only types 0 to 4 to a preset; any other TYPE value leaves every field of
        ''' this criterion unchanged.
        ''' </summary>
        Public Sub SetCriteria(ByRef TYPE As Integer, ByRef MyU As Integer)
            Select Case TYPE
                Case TYPE_ELASTIC
                    SetFrom_Elastic()
                Case TYPE_ICC_AC358
                    SetFrom_ICC_AC358(MyU)
                Case TYPE_DAVISSON
                    SetFrom_Davisson(MyU)
                Case TYPE_NYC_Helical_2011_011
                    SetFrom_NYC_2011_011(MyU)
                Case TYPE_BUTLER_HOY
                    SetFrom_ButlerHoy(MyU)
            End Select
        End Sub

        ''' <summary>
        ''' No unit conversion is applied here because a, bP and bS are all zero and the cap is off,
        ''' so ReturnYatP returns just P/Kpile. mSlope is not reset.
        ''' </summary>
        Public Sub SetFrom_Elastic()
            Me.bP = 0
            Me.mEL = 1
            Me.a = 0
            Me.bS = 0
            Me.Name = "Elastic"
            Me.DplateType = 0
            Me.DetermineLoad = False
            Me.IsUltimateCriterion = False
            Me.HasMaxNetSettlement = False
            Me.MaxNetSettlement = 0.75
            Me.DefineFromSlope = False
            Me.IsActive = True
            Me.IsVisible = True
            Me.MyColor = Color.LightGray
        End Sub

        ''' <summary>
        ''' ModifyStandarUnits runs after a and MaxNetSettlement are set, so both are rescaled. bP
        ''' stays 0.1 because it multiplies a diameter that is already in the active units.
        ''' </summary>
        Public Sub SetFrom_ICC_AC358(ByRef MyU As Integer)
            Me.Name = "ICC-AC358"
            Me.a = 0
            Me.bP = 0.1
            Me.mEL = 1
            ' DplateType 1 makes the offset 0.1 times the first plate's diameter; for a first
            ' plate of 10 the line starts at a settlement of 1.0.
            Me.DplateType = 1
            Me.DetermineLoad = True
            Me.IsUltimateCriterion = True
            Me.HasMaxNetSettlement = False
            Me.MaxNetSettlement = 0.75
            Me.ModifyStandarUnits(MyU)
            Me.MyColor = Color.DarkGreen
            Me.DefineFromSlope = False
        End Sub

        ''' <summary>
        ''' Worked offset with a shaft diameter of 12: 0.15 + 0 + 12/120 = 0.25 at zero load.
        ''' Because bP is 0, the largest-plate diameter picked by DplateType 2 adds nothing.
        ''' </summary>
        Public Sub SetFrom_Davisson(ByRef MyU As Integer)
            Me.Name = "Davisson"
            Me.a = 0.15
            Me.bP = 0
            Me.bS = 1 / 120
            Me.mEL = 1
            Me.DplateType = 2
            Me.DetermineLoad = True
            Me.IsUltimateCriterion = True
            Me.HasMaxNetSettlement = False
            Me.MaxNetSettlement = 0.75
            ' Rescales the 0.15 offset and the 0.75 cap into the active length unit; bS stays
            ' 1/120 because it is a ratio of the shaft diameter.
            Me.ModifyStandarUnits(MyU)
            Me.MyColor = Color.Green
            Me.DefineFromSlope = False
        End Sub
        ''' <summary>
        ''' With HasMaxNetSettlement True and plates of 8, 10 and 12, the averaged plate diameter of
        ''' 10 gives 0.1*10 = 1.0. This is capped to 0.75 before P/Kpile is added.
        ''' </summary>
        Public Sub SetFrom_NYC_2011_011(ByRef MyU As Integer)
            Me.Name = "New York City 2011-011"
            Me.a = 0
            Me.bP = 0.1
            Me.mEL = 1
            Me.mEL = 1
            Me.DplateType = 0
            Me.DetermineLoad = True
            Me.IsUltimateCriterion = True
            Me.HasMaxNetSettlement = True
            Me.MaxNetSettlement = 0.75
            Me.ModifyStandarUnits(MyU)
            Me.MyColor = Color.Green
            Me.DefineFromSlope = False
        End Sub
        ''' <summary>
        ''' DefineFromSlope True makes ReturnYatP ignore a, bP, bS and the cap, so the settlement
        ''' line is P/Kpile alone.
        ''' </summary>
        Public Sub SetFrom_ButlerHoy(ByRef MyU As Integer)
            Me.Name = "Butler-Hoy"
            Me.a = 0
            Me.bP = 0.1
            Me.mEL = 1
            Me.mEL = 1
            Me.DplateType = 0
            Me.DetermineLoad = True
            Me.IsUltimateCriterion = True
            Me.HasMaxNetSettlement = False
            Me.MaxNetSettlement = 0.75
            Me.DefineFromSlope = True
            Me.mSlope = 0.025
            ' Called after mSlope is assigned so the 0.025 slope is rescaled together with a and
            ' MaxNetSettlement.
            Me.ModifyStandarUnits(MyU)
            Me.MyColor = Color.Green
        End Sub
        ''' <summary>
        ''' Only MyU values above 1 trigger a conversion. Entry 0 of UnitConvert is the reference,
        ''' and entry MyU-1 is the target system.
        ''' </summary>
        Public Sub ModifyStandarUnits(ByRef MyU As Integer)
            If MyU > 1 Then
                Dim CF1 As Double
                ' CF1 is the ratio of the reference Dx to the target Dx. It scales the
                ' length-valued fields a and MaxNetSettlement, while the diameter ratios bP and bS
                ' are left alone.
                CF1 = UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx
                Me.a *= CF1
                Me.MaxNetSettlement *= CF1
                ' The slope is scaled by the length ratio times the ratio of the SectionModulus
                ' factors of the same two entries.
                Me.mSlope *= CF1 * UnitConvert(0).SectionModulus / UnitConvert(MyU - 1).SectionModulus
            End If
        End Sub
        ''' <summary>
        ''' Scales only a by Utemp.Dx; MaxNetSettlement, mSlope and the ratios are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion)
            Me.a *= Utemp.Dx
        End Sub
        ''' <summary>
        ''' Settlement at load P, as offset plus elastic shortening. For example, with a = 0, bP =
        ''' 0.1, Dp = 10, bS = 0, P = 50 and Kpile = 100, the result is 0 + 1.0 + 0 + 0.5 = 1.5.
        ''' </summary>
        Public Function ReturnYatP(ByRef P As Double, ByRef Dp As Double, ByRef Ds As Double, ByRef Kpile As Double,
        ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim Y1 As Double
            Y1 = Me.a + Me.bP * Dp + Me.bS * Ds + P / Kpile
            If Me.HasMaxNetSettlement Then
                ' The outer Math.Min against the uncapped Y1 keeps the capped value from ever
                ' exceeding the plain formula. With an offset of 1.0 and a cap of 0.75, P = 50 and
                ' Kpile = 100 give min(0.75 + 0.5, 1.5) = 1.25.
                Y1 = Math.Min(Math.Min(Me.a + Me.bP * Dp + Me.bS * Ds, Me.MaxNetSettlement) + P / Kpile, Y1)
            End If
            ' Checked last, so it overrides both the plain and the capped result even when
            ' HasMaxNetSettlement is also True.
            If Me.DefineFromSlope Then
                Y1 = P / Kpile
            End If
            Return Y1
        End Function
        ''' <summary>
        ''' Passes the y and P arrays of PY by reference, so the arrays that SetPYgraph allocates
        ''' end up stored in PY itself.
        ''' </summary>
        Public Sub SetPYgraphPYresponse(ByRef PY As PYresponse, ByRef Pult As Double,
                                        ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile, ByRef H As Helical_Anchor, ByRef HA As Helical_Analysis_Settings, ByVal MyN As Integer, ByRef MyHRES As HelicalPileResults)
            SetPYgraph(PY.y, PY.P, Pult, MyI, HP, H, HA, MyN, MyHRES)
        End Sub

        ''' <summary>
        ''' Same forwarding as SetPYgraphPYresponse, but for the non-helical path, which takes a
        ''' load type instead of a helical anchor.
        ''' </summary>
        Public Sub SetPYgraphPYresponseNH(ByRef PY As PYresponse, ByRef Pult As Double,
         ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByVal MyN As Integer, ByRef LoadType As Integer, ByRef HRES As HelicalPileResults)
            SetPYgraphNH(PY.y, PY.P, Pult, MyI, HP, HA, MyN, LoadType, HRES)
        End Sub

        ''' <summary>
        ''' Derives the three inputs of the core SetPYgraph from a helical pile. The shaft diameter
        ''' comes from the anchor, the plate diameter follows DplateType, and the axial stiffness
        ''' comes from HP.Kaxial_Shaft.
        ''' </summary>
        Public Sub SetPYgraph(ByRef Y() As Double, ByRef P() As Double, ByRef Pult As Double,
                               ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile, ByRef H As Helical_Anchor,
                               ByRef HA As Helical_Analysis_Settings, ByVal MyN As Integer, ByRef MyRES As HelicalPileResults)
            ' This sub sets the maximum load that provokes = settlement from the curve
            Dim i As Integer
            Dim Ds As Double
            Dim Dp As Double
            Dim Kpile As Double
            Dim Dmax As Double
            Dim KAxial As Double
            ' find equation Y = a + db*DbS + da*DAS + P/Kaxial
            Y = Nothing
            P = Nothing
            Ds = H.Dp
            ' A grouted shaft replaces the anchor's Dp with the grout diameter, so bS then scales
            ' the grouted diameter.
            If HP.ShaftIsGrouted Then Ds = HP.ShaftGroutDiameter
            ' The stiffness uses the fixed plus free length, the analysis settings and the
            ' corrosion flag from HA, and HP.Lexternal + 1 as a further argument.
            KAxial = HP.Kaxial_Shaft(MyN, H, HP.Lfix + HP.Lfree, HA, MyI, HA.Settlement_IncludeCorrosion, False, HP.Lexternal + 1, MyRES)
            Select Case Me.DplateType
                Case 0 'elastic
                    ' Dmax starts at 0, so the sum here and the Math.Max in case 2 both build from
                    ' zero. Plates of 8, 10 and 12 give an average of 30/3 = 10 here and a maximum
                    ' of 12 in case 2.
                    For i = 0 To HP.MyPlates.GetUpperBound(0)
                        Dmax += HP.MyPlates(i).D
                    Next
                    ' GetUpperBound + 1 is the plate count, which turns the sum into an average.
                    Dmax /= (1 + HP.MyPlates.GetUpperBound(0))
                Case 1  'ICC
                    Dmax = HP.MyPlates(0).D
                Case 2 'Davisson
                    For i = 0 To HP.MyPlates.GetUpperBound(0)
                        Dmax = Math.Max(Dmax, HP.MyPlates(i).D)
                    Next
            End Select
            ' The Dmax result is passed as the plate diameter Dp, and KAxial as Kpile.
            SetPYgraph(Y, P, Pult, MyI, Dmax, Ds, KAxial)
        End Sub

        ''' <summary>
        ''' Builds a two-point line from zero load to Pult. ReturnYatP is linear in P in every
        ''' branch, so those two points describe the whole line. For an offset of 0.25, Pult = 200
        ''' and Kpile = 100, Y = {0.25, 2.25} and P = {0, 200}.
        ''' </summary>
        Public Sub SetPYgraph(ByRef Y() As Double, ByRef P() As Double, ByRef Pult As Double,
                               ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Dp As Double, ByRef Ds As Double, ByRef Kpile As Double)
            ' This sub sets the maximum load that provokes = settlement from the curve
            ReDim Y(2 - 1)
            ReDim P(2 - 1)
            ' At zero load only the offset remains, or 0 when DefineFromSlope is set.
            Y(0) = Me.ReturnYatP(0, Dp, Ds, Kpile, MyI)
            Y(1) = Me.ReturnYatP(Pult, Dp, Ds, Kpile, MyI)
            P(0) = 0
            P(1) = Pult
        End Sub
        ''' <summary>
        ''' Non-helical variant. It averages the shaft diameters of the first stress point and
        ''' combines segment stiffnesses as springs in series, then draws the line with the tip
        ''' plate's diameter.
        ''' </summary>
        Public Sub SetPYgraphNH(ByRef Y() As Double, ByRef P() As Double, ByRef Pult As Double,
           ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings,
           ByVal MyN As Integer, ByRef LoadType As Integer, ByRef HRES As HelicalPileResults)
            ' This sub sets the maximum load that provokes = settlement from the curve
            Dim i As Integer
            Dim Ds As Double
            Dim Dp As Double
            Dim KAxial As Double
            ' find equation Y = a + db*DbS + da*DAS + P/Kaxial
            Y = Nothing
            P = Nothing
            Dim AverageDs As Double
            Dim sumKs As Double
            ' The average uses StressPoints(0), while the stiffness loop below reads
            ' StressPoints(MyN).
            For i = 0 To HRES.StressPoints(0).D_Shaft.GetUpperBound(0)
                AverageDs += HRES.StressPoints(0).D_Shaft(i)
            Next
            AverageDs /= (1 + HRES.StressPoints(0).D_Shaft.GetUpperBound(0))
            Dim Ls As Double
            ' One stiffness per segment between consecutive nodes, so there is one entry fewer
            ' than the number of shaft diameters.
            Dim Ks(0 To HRES.StressPoints(0).D_Shaft.GetUpperBound(0) - 1) As Double
            Dim nh As Integer
            ' Each segment spans node i to node i+1; its length Ls is measured between those nodes
            ' of stress point MyN.
            For i = 0 To HRES.StressPoints(0).D_Shaft.GetUpperBound(0) - 1
                nh = i + 1
                Ls = MOD_PileSettlementAnalysis.StressPointDistanceFromNodes(i, nh, HRES.StressPoints(MyN))
                ' For a section flagged IsTampered, DAtX is the diameter at the segment's
                ' percentage along the section divided by the section's plain diameter, and this
                ' ratio is passed to Kaxial_NH. Other sections pass a ratio of 1 with the flag
                ' False.
                If HP.Li(HRES.StressPoints(MyN).Lid(i)).IsTampered Then
                    Dim DAtX As Object
                    DAtX = ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i)).getD(HRES.StressPoints(MyN).percentageL(i), HP.Li(HRES.StressPoints(MyN).Lid(i)).PreviousSection, True) / ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i)).getD()
                    Ks(i) = HP.Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i)), Ls, MyI, LoadType, True, DAtX)
                Else
                    Ks(i) = HP.Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i)), Ls, MyI, LoadType, False, 1)
                End If
                ' Only positive stiffnesses enter the series sum; a zero or negative segment is
                ' left out instead of being divided by.
                If Ks(i) > 0 Then

                    sumKs += 1 / Ks(i)
                End If
            Next
            ' Series combination: segments of 100 and 300 give 1/100 + 1/300 = 0.01333, so KAxial
            ' = 75.
            KAxial = 1 / sumKs
            Dp = HP.MyTipPlate.D
            SetPYgraph(Y, P, Pult, MyI, Dp, AverageDs, KAxial)
        End Sub

        ''' <summary>
        ''' Copies every instance field into P2. When P2 is Nothing, a new object is created and,
        ''' since P2 is ByRef, handed back to the caller. All fields are value types or strings, so
        ''' later edits to one object do not show in the other.
        ''' </summary>
        Public Sub copy(ByRef P2 As PileSettlementAcceptance)
            If P2 Is Nothing Then P2 = New PileSettlementAcceptance
            P2.Name = Name
            P2.a = Me.a
            P2.bP = Me.bP
            P2.bS = Me.bS
            P2.DetermineLoad = Me.DetermineLoad
            P2.DplateType = Me.DplateType
            P2.IsActive = Me.IsActive
            P2.IsVisible = Me.IsVisible
            P2.IsUltimateCriterion = Me.IsUltimateCriterion
            P2.mEL = Me.mEL
            P2.MyColor = Me.MyColor
            P2.HasMaxNetSettlement = Me.HasMaxNetSettlement
            P2.MaxNetSettlement = Me.MaxNetSettlement
            P2.DefineFromSlope = Me.DefineFromSlope
            P2.mSlope = Me.mSlope
            P2.MaxLoadTestCriteriaCode_FHWADFLT2 = Me.MaxLoadTestCriteriaCode_FHWADFLT2
        End Sub

        ''' <summary>
        ''' Ignores Me. P2 becomes a new array of P1's size, and each element is filled by
        ''' P1(i).copy, which creates a new object because each new slot starts as Nothing. A
        ''' Nothing P1 leaves P2 as Nothing.
        ''' </summary>
        Public Sub copy(ByVal P1() As PileSettlementAcceptance, ByRef P2() As PileSettlementAcceptance)
            P2 = Nothing
            Dim MyUB As Integer = -1
            Dim i As Integer
            If Not P1 Is Nothing Then
                MyUB = P1.GetUpperBound(0)
                ReDim Preserve P2(MyUB)
                For i = 0 To MyUB
                    P1(i).copy(P2(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Appends one Elastic criterion. A Nothing array has upper bound -1 here, so it becomes a
        ''' one-element array.
        ''' </summary>
        Public Sub Add(ByRef P() As PileSettlementAcceptance)
            Dim MyUB As Integer = -1
            If Not P Is Nothing Then
                MyUB = P.GetUpperBound(0)
            End If
            MyUB += 1
            ReDim Preserve P(MyUB)
            P(MyUB) = New PileSettlementAcceptance
            P(MyUB).SetFrom_Elastic()
        End Sub
        ''' <summary>
        ''' Removes index Ni by copying each later entry's field values into the entry before it,
        ''' then trimming the last slot. For [A, B, C] and Ni = 1, object B receives C's values and
        ''' the array becomes two long.
        ''' </summary>
        Public Sub Delete(ByRef P() As PileSettlementAcceptance, ByRef Ni As Integer)
            If Not P Is Nothing Then
                Dim MyUB As Integer
                MyUB = P.GetUpperBound(0)
                ' A single-entry array is reset to Nothing rather than to an empty array, whatever
                ' Ni is.
                If MyUB = 0 Then
                    P = Nothing
                    Exit Sub
                End If
                Dim i As Integer
                For i = Ni To MyUB - 1
                    P(i + 1).copy(P(i))
                Next
                MyUB -= 1
                ReDim Preserve P(MyUB)
            End If
        End Sub

        ''' <summary>
        ''' Writes one PileAcceptanceCriterion element with ID as an attribute and one child element
        ''' per field. Numbers and booleans are converted to text implicitly, and the colour is
        ''' stored as its ARGB integer.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("PileAcceptanceCriterion")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("a", a)
            w.WriteElementString("bP", bP)
            w.WriteElementString("mEL", mEL)
            w.WriteElementString("bS", bS)
            w.WriteElementString("DplateType", DplateType)
            w.WriteElementString("DetermineLoad", DetermineLoad)
            w.WriteElementString("IsUltimateCriterion", IsUltimateCriterion)
            w.WriteElementString("IsActive", IsActive)
            w.WriteElementString("IsVisible", IsVisible)
            w.WriteElementString("MyColor", MyColor.ToArgb)
            w.WriteElementString("HasMaxNetSettlement", HasMaxNetSettlement)
            w.WriteElementString("MaxNetSettlement", MaxNetSettlement)
            w.WriteElementString("DefineFromSlope", DefineFromSlope)
            w.WriteElementString("mSlope", mSlope)
            w.WriteElementString("MaxLoadTestCriteriaCode_FHWADFLT2", MaxLoadTestCriteriaCode_FHWADFLT2)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Preset values are set first, so a node that lacks the colour, cap or slope elements
        ''' still gets defined values. Any other field missing from the node keeps its current
        ''' value, and unknown element names are ignored.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)

            Dim XN As System.Xml.XmlNode
            Dim cl As Integer
            MyColor = Color.Red
            HasMaxNetSettlement = False
            MaxNetSettlement = 0.75
            DefineFromSlope = False
            mSlope = 0.025
            For Each XN In XL.ChildNodes
                Select Case XN.LocalName
                    Case "Name"
                        Name = XN.InnerText
                    Case "a"
                        ' The text is converted implicitly to Double, Integer or Boolean by the
                        ' assignment; text that cannot convert raises an exception.
                        a = XN.InnerText
                    Case "bP"
                        bP = XN.InnerText
                    Case "mEL"
                        mEL = XN.InnerText
                    Case "bS"
                        bS = XN.InnerText
                    Case "DplateType"
                        DplateType = XN.InnerText
                    Case "DetermineLoad"
                        DetermineLoad = XN.InnerText
                    Case "IsUltimateCriterion"
                        IsUltimateCriterion = XN.InnerText
                    Case "IsActive"
                        IsActive = XN.InnerText
                    Case "IsVisible"
                        IsVisible = XN.InnerText
                    Case "MyColor"
                        ' The colour goes back through an Integer, which reverses the ToArgb used
                        ' when writing.
                        cl = XN.InnerText
                        MyColor = Color.FromArgb(cl)
                    Case "HasMaxNetSettlement"
                        HasMaxNetSettlement = XN.InnerText
                    Case "MaxNetSettlement"
                        MaxNetSettlement = XN.InnerText
                    Case "DefineFromSlope"
                        DefineFromSlope = XN.InnerText
                    Case "mSlope"
                        mSlope = XN.InnerText
                    Case "MaxLoadTestCriteriaCode_FHWADFLT2"
                        MaxLoadTestCriteriaCode_FHWADFLT2 = XN.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Number holds the upper bound rather than the count, so a two-entry list writes 1 and a
        ''' Nothing list writes -1. Each entry's ID attribute is its array index.
        ''' </summary>
        Public Sub WritePileSettlementAcceptanceToXML(ByRef X As Xml.XmlWriter, ByVal H() As PileSettlementAcceptance, ByRef GENNAME As String)
            Dim MyUB As Integer = -1
            Dim i As Integer
            X.WriteStartElement(GENNAME)
            X.WriteAttributeString("ID", GENNAME)
            If Not H Is Nothing Then
                MyUB = H.GetUpperBound(0)
                ' Number is written before the entries because the reader sizes the array from it
                ' before any entry arrives.
                X.WriteElementString("Number", MyUB)
                For i = 0 To MyUB
                    H(i).WriteToXML(X, i)
                Next
            Else
                X.WriteElementString("Number", MyUB)
            End If
            X.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Entries are placed by their ID attribute, so they may arrive in any order as long as
        ''' Number comes first. Number = -1 gives ReDim H(-1), which is an empty array rather than
        ''' Nothing.
        ''' </summary>
        Public Sub ReadPileSettlementAcceptanceFromXML(ByRef xL As Xml.XmlNode, ByRef H() As PileSettlementAcceptance)
            Dim XN As Xml.XmlNode
            Dim i As Integer
            Dim MyUB As Integer
            H = Nothing
            For Each XN In xL.ChildNodes
                Select Case XN.LocalName
                    Case "Number"
                        MyUB = XN.InnerText
                        ReDim H(MyUB)
                    Case "PileAcceptanceCriterion"
                        ' An ID outside 0..Number raises an index exception on the next line.
                        i = XN.Attributes("ID").InnerText
                        H(i) = New PileSettlementAcceptance
                        H(i).ReadFromXML(XN)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Walks the PY curve segment by segment, comparing each segment's dy/dP slope with m1. On
        ''' the first segment whose slope reaches m1, Yval1 and Pval1 come from Find_VALinBetweenX
        ''' using the previous slope m0 and this slope m2.
        ''' </summary>
        Public Function FindPYatSlope(ByRef PY1 As PYresponse, ByRef m1 As Double,
                                      ByRef Yval1 As Double, ByRef Pval1 As Double) As Boolean
            Dim m0 As Double
            Dim UB As Integer
            Dim m2 As Double
            UB = PY1.y.Count - 1
            ' m0 starts at 0, so a first segment that already meets m1 is compared against slope
            ' 0, with the index clamped to point 0.
            For i As Integer = 1 To UB
                m2 = (PY1.y(i) - PY1.y(i - 1)) / (PY1.P(i) - PY1.P(i - 1))
                ' With y = 0, 0.1, 0.3, 0.7 at P = 0, 10, 20, 30 and m1 = 0.025, the slopes are
                ' 0.01, 0.02 and 0.04. The match is at i = 3, with m0 = 0.02, y(1) = 0.1 and m2 =
                ' 0.04, y(2) = 0.3.
                If m2 >= m1 Then
                    Yval1 = Find_VALinBetweenX(m1, m0, PY1.y(Math.Max(i - 2, 0)), m2, PY1.y(i - 1))
                    Pval1 = Find_VALinBetweenX(m1, m0, PY1.P(Math.Max(i - 2, 0)), m2, PY1.P(i - 1))
                    Return True
                Else
                    m0 = m2
                End If
            Next
            ' no solution found before reaching the maximumload
            Yval1 = PY1.y(UB)
            Pval1 = PY1.P(UB)
            Return False
        End Function

        ''' <summary>
        ''' Gets the code/abbreviation for a failure criteria type
        ''' </summary>
        ''' <param name="typeID">The TYPE constant value</param>
        ''' <returns>The failure criteria code (e.g., "ELASTIC", "DA")</returns>
        Public Shared Function GetFailureCriteriaCode(ByVal typeID As Integer) As String
            ' Each of the 37 TYPE constants maps to a distinct code; any other number returns an
            ' empty string, which the list builders below use to skip it.
            Select Case typeID
                Case TYPE_ELASTIC : Return "ELASTIC"
                Case TYPE_ICC_AC358 : Return "ICC_AC358"
                Case TYPE_DAVISSON : Return "DA"
                Case TYPE_NYC_Helical_2011_011 : Return "NYC_Helical"
                Case TYPE_BUTLER_HOY : Return "BUH"
                Case TYPE_NOT_DEFINED : Return "NONE"
                Case TYPE_AASHTO : Return "AA"
                Case TYPE_AASHTO_FDOT : Return "AF"
                Case TYPE_BOCA : Return "BO"
                Case TYPE_BRINCH_HANSEN_80 : Return "BRH80"
                Case TYPE_BRINCH_HANSEN_90 : Return "BRH90"
                Case TYPE_CHIN : Return "CH"
                Case TYPE_CURVATURE : Return "CU"
                Case TYPE_FDOT : Return "FD"
                Case TYPE_FULLER_HOY : Return "FH"
                Case TYPE_FHWA : Return "FHWA"
                Case TYPE_HANSEN : Return "HA"
                Case TYPE_HOUSEL : Return "HO"
                Case TYPE_LATERAL_LOAD : Return "LL"
                Case TYPE_LOG_LOG : Return "LOG"
                Case TYPE_MAZURKIEWICZ : Return "MAZ"
                Case TYPE_MAXIMUM_CURVATURE : Return "MC"
                Case TYPE_MODIFIED_DAVISSON : Return "MDA"
                Case TYPE_MAXIMUM_LOAD : Return "ML"
                Case TYPE_NA : Return "NA"
                Case TYPE_OTHER : Return "OTHER"
                Case TYPE_PLUNGING : Return "PL"
                Case TYPE_SLOPE_TANGENT : Return "ST"
                Case TYPE_TANGENT : Return "TA"
                Case TYPE_TERZAGHI_1_INCH : Return "TER"
                Case TYPE_10_PERCENT_PILE_DIAMETER : Return "TP"
                ' TYPE_UNKNOWN shares the code string UNK with the MaxLoadTestCriteria constants.
                Case TYPE_UNKNOWN : Return MaxLoadTestCriteriaCode_UNK
                Case TYPE_USACE : Return "USACE"
                Case TYPE_VESIC : Return "VE"
                Case TYPE_DEBEER : Return "DEB"
                Case TYPE_DECOURT : Return "DEC"
                Case TYPE_DOUBLE_TANGENT : Return "DT"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Gets the description of a failure criteria type
        ''' </summary>
        ''' <param name="typeID">The TYPE constant value</param>
        ''' <returns>The failure criteria description (e.g., "Davisson", "Brinch Hansen 90%")</returns>
        Public Shared Function GetFailureCriteriaDescription(ByVal typeID As Integer) As String
            ' Every constant from 0 to 36 has a non-empty description; other numbers give an empty
            ' string.
            Select Case typeID
                Case TYPE_ELASTIC : Return "Elastic"
                Case TYPE_ICC_AC358 : Return "ICC AC358"
                Case TYPE_DAVISSON : Return "Davisson"
                Case TYPE_NYC_Helical_2011_011 : Return "NYC Helical 2011-011"
                Case TYPE_BUTLER_HOY : Return "Butler Hoy"
                Case TYPE_NOT_DEFINED : Return "Not Defined"
                Case TYPE_AASHTO : Return "AASHTO"
                Case TYPE_AASHTO_FDOT : Return "AASHTO/FDOT"
                Case TYPE_BOCA : Return "Boca"
                Case TYPE_BRINCH_HANSEN_80 : Return "Brinch Hansen 80%"
                Case TYPE_BRINCH_HANSEN_90 : Return "Brinch Hansen 90%"
                Case TYPE_CHIN : Return "Chin"
                Case TYPE_CURVATURE : Return "Curvature"
                Case TYPE_FDOT : Return "FDOT"
                Case TYPE_FULLER_HOY : Return "Fuller-Hoy"
                Case TYPE_FHWA : Return "FHWA"
                Case TYPE_HANSEN : Return "Hansen"
                Case TYPE_HOUSEL : Return "Housel"
                Case TYPE_LATERAL_LOAD : Return "Lateral Load"
                Case TYPE_LOG_LOG : Return "log-log"
                Case TYPE_MAZURKIEWICZ : Return "Mazurkiewicz"
                Case TYPE_MAXIMUM_CURVATURE : Return "Maximum Curvature"
                Case TYPE_MODIFIED_DAVISSON : Return "Modified Davisson Offset Limit"
                Case TYPE_MAXIMUM_LOAD : Return "Maximum Load"
                Case TYPE_NA : Return "NA"
                Case TYPE_OTHER : Return MaxLoadTestCriteriaDesc_OTH
                Case TYPE_PLUNGING : Return "Plunging"
                Case TYPE_SLOPE_TANGENT : Return "Slope Tangent"
                Case TYPE_TANGENT : Return "Tangent"
                Case TYPE_TERZAGHI_1_INCH : Return "Terzaghi - 1 inch"
                Case TYPE_10_PERCENT_PILE_DIAMETER : Return "10% Pile Diameter"
                Case TYPE_UNKNOWN : Return "Unknown/Not Specified"
                Case TYPE_USACE : Return "US Army Corps of Engineers"
                Case TYPE_VESIC : Return "Vesic"
                Case TYPE_DEBEER : Return "DeBeer"
                Case TYPE_DECOURT : Return "DeCourt"
                Case TYPE_DOUBLE_TANGENT : Return "Double Tangent"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Checks if a failure criteria is marked as legacy
        ''' </summary>
        ''' <param name="typeID">The TYPE constant value</param>
        ''' <returns>True if the criteria is legacy, False otherwise</returns>
        Public Shared Function IsLegacyFailureCriteria(ByVal typeID As Integer) As Boolean
            ' Exactly ten types count as legacy; all the others return False.
            Select Case typeID
                Case TYPE_AASHTO, TYPE_AASHTO_FDOT, TYPE_BOCA, TYPE_CURVATURE,
                     TYPE_FDOT, TYPE_FHWA, TYPE_NA, TYPE_SLOPE_TANGENT,
                     TYPE_TANGENT, TYPE_DOUBLE_TANGENT
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Gets the failure criteria type ID from a code
        ''' </summary>
        ''' <param name="code">The failure criteria code (e.g., "ELASTIC", "DA")</param>
        ''' <returns>The TYPE constant value, or -1 if not found</returns>
        Public Shared Function GetFailureCriteriaTypeFromCode(ByVal code As String) As Integer
            ' Matching ignores surrounding spaces and letter case, so " nyc_helical " finds
            ' TYPE_NYC_Helical_2011_011. Every code from GetFailureCriteriaCode round-trips back
            ' to its type. A Nothing code throws at Trim.
            Dim upperCode = code.Trim().ToUpper()
            Select Case upperCode
                Case "ELASTIC" : Return TYPE_ELASTIC
                Case "ICC_AC358" : Return TYPE_ICC_AC358
                Case "DA" : Return TYPE_DAVISSON
                Case "NYC_HELICAL" : Return TYPE_NYC_Helical_2011_011
                Case "BUH" : Return TYPE_BUTLER_HOY
                Case "NONE" : Return TYPE_NOT_DEFINED
                Case "AA" : Return TYPE_AASHTO
                Case "AF" : Return TYPE_AASHTO_FDOT
                Case "BO" : Return TYPE_BOCA
                Case "BRH80" : Return TYPE_BRINCH_HANSEN_80
                Case "BRH90" : Return TYPE_BRINCH_HANSEN_90
                Case "CH" : Return TYPE_CHIN
                Case "CU" : Return TYPE_CURVATURE
                Case "FD" : Return TYPE_FDOT
                Case "FH" : Return TYPE_FULLER_HOY
                Case "FHWA" : Return TYPE_FHWA
                Case "HA" : Return TYPE_HANSEN
                Case "HO" : Return TYPE_HOUSEL
                Case "LL" : Return TYPE_LATERAL_LOAD
                Case "LOG" : Return TYPE_LOG_LOG
                Case "MAZ" : Return TYPE_MAZURKIEWICZ
                Case "MC" : Return TYPE_MAXIMUM_CURVATURE
                Case "MDA" : Return TYPE_MODIFIED_DAVISSON
                Case "ML" : Return TYPE_MAXIMUM_LOAD
                Case "NA" : Return TYPE_NA
                Case "OTHER" : Return TYPE_OTHER
                Case "PL" : Return TYPE_PLUNGING
                Case "ST" : Return TYPE_SLOPE_TANGENT
                Case "TA" : Return TYPE_TANGENT
                Case "TER" : Return TYPE_TERZAGHI_1_INCH
                Case "TP" : Return TYPE_10_PERCENT_PILE_DIAMETER
                Case MaxLoadTestCriteriaCode_UNK : Return TYPE_UNKNOWN
                Case "USACE" : Return TYPE_USACE
                Case "VE" : Return TYPE_VESIC
                Case "DEB" : Return TYPE_DEBEER
                Case "DEC" : Return TYPE_DECOURT
                Case "DT" : Return TYPE_DOUBLE_TANGENT
                Case Else : Return -1
            End Select
        End Function

        ''' <summary>
        ''' Checks if a failure criteria code is valid
        ''' </summary>
        ''' <param name="code">The failure criteria code to check</param>
        ''' <returns>True if the code is valid, False otherwise</returns>
        Public Shared Function IsValidFailureCriteriaCode(ByVal code As String) As Boolean
            ' Valid means the code maps to a type, so the same trimming and case folding apply.
            Return GetFailureCriteriaTypeFromCode(code) <> -1
        End Function

        ''' <summary>
        ''' Gets all available failure criteria codes
        ''' </summary>
        ''' <returns>A list of all valid failure criteria codes</returns>
        Public Shared Function GetAllFailureCriteriaCodes() As List(Of String)
            Dim codes As New List(Of String)()
            ' Every type from 0 to 36 has a code, so the list holds 37 entries in type order.
            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                Dim code = GetFailureCriteriaCode(i)
                If Not String.IsNullOrEmpty(code) Then
                    codes.Add(code)
                End If
            Next
            Return codes
        End Function

        ''' <summary>
        ''' Gets all available failure criteria types with descriptions
        ''' </summary>
        ''' <returns>A dictionary mapping TypeID to Description</returns>
        Public Shared Function GetAllFailureCriteriaTypes() As Dictionary(Of Integer, String)
            ' Keys are the type numbers 0 to 36, so the dictionary has one entry per constant.
            Dim types As New Dictionary(Of Integer, String)()
            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                Dim desc = GetFailureCriteriaDescription(i)
                If Not String.IsNullOrEmpty(desc) Then
                    types.Add(i, desc)
                End If
            Next
            Return types
        End Function

        ''' <summary>
        ''' Gets a DataTable with all failure criteria information including legacy status
        ''' </summary>
        ''' <returns>A DataTable with columns: TypeID (int), Code (string), Description (string), IsLegacy (bool)</returns>
        Public Shared Function GetFailureCriteriaTypesAsDataTable() As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("TypeID", GetType(Integer))
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("IsLegacy", GetType(Boolean))

            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                Dim code = GetFailureCriteriaCode(i)
                Dim desc = GetFailureCriteriaDescription(i)
                ' A row is added only when both code and description are non-empty, which holds
                ' for all 37 types.
                If Not String.IsNullOrEmpty(code) And Not String.IsNullOrEmpty(desc) Then
                    dt.Rows.Add(i, code, desc, IsLegacyFailureCriteria(i))
                End If
            Next

            Return dt
        End Function

        ''' <summary>
        ''' Gets failure criteria type information as a combined string for UI
        ''' </summary>
        ''' <param name="typeID">The TYPE constant value</param>
        ''' <returns>A string in format "CODE - Description"</returns>
        Public Shared Function GetFailureCriteriaInfo(ByVal typeID As Integer) As String
            ' Type 2 gives "DA - Davisson"; an unknown number gives " - " because both lookups
            ' return empty strings.
            Return $"{GetFailureCriteriaCode(typeID)} - {GetFailureCriteriaDescription(typeID)}"
        End Function

        ''' <summary>
        ''' Searches for failure criteria types by partial description match
        ''' </summary>
        ''' <param name="partialDesc">Partial description to search for (case-insensitive)</param>
        ''' <returns>A list of matching type IDs and descriptions</returns>
        Public Shared Function FindFailureCriteriaByDescription(ByVal partialDesc As String) As List(Of KeyValuePair(Of Integer, String))
            Dim matches As New List(Of KeyValuePair(Of Integer, String))()
            ' The search term is trimmed and lower-cased, so "hansen" matches types 9, 10 and 16.
            ' An empty or all-space term matches every type, and a Nothing term throws at Trim.
            Dim searchTerm = partialDesc.Trim().ToLower()

            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                If GetFailureCriteriaDescription(i).ToLower().Contains(searchTerm) Then
                    matches.Add(New KeyValuePair(Of Integer, String)(i, GetFailureCriteriaDescription(i)))
                End If
            Next

            Return matches
        End Function

        ''' <summary>
        ''' Gets all legacy failure criteria
        ''' </summary>
        ''' <returns>A list of legacy failure criteria type IDs</returns>
        Public Shared Function GetLegacyFailureCriteriaTypes() As List(Of Integer)
            Dim legacyTypes As New List(Of Integer)()
            ' Yields the ten legacy IDs in ascending order: 6, 7, 8, 12, 13, 15, 24, 27, 28 and
            ' 36.
            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                If IsLegacyFailureCriteria(i) Then
                    legacyTypes.Add(i)
                End If
            Next
            Return legacyTypes
        End Function

        ''' <summary>
        ''' Gets all non-legacy (current/standard) failure criteria
        ''' </summary>
        ''' <returns>A list of non-legacy failure criteria type IDs</returns>
        Public Shared Function GetNonLegacyFailureCriteriaTypes() As List(Of Integer)
            Dim nonLegacyTypes As New List(Of Integer)()
            ' The complement of the legacy list over 0 to 36, giving 27 IDs in ascending order.
            For i As Integer = 0 To TYPE_DOUBLE_TANGENT
                If Not IsLegacyFailureCriteria(i) Then
                    nonLegacyTypes.Add(i)
                End If
            Next
            Return nonLegacyTypes
        End Function
    End Class

End Module
