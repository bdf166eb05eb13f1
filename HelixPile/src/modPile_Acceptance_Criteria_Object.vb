''' <summary>
''' Defines one settlement acceptance criterion as a straight load-settlement line, with presets,
''' unit scaling, copying and array editing, XML persistence and a shared lookup of numbered
''' failure-criterion types. A caller usually fills an array through SetDefaultCriteria or Add, then
''' calls SetPYgraph or SetPYgraphNH. These reduce the pile to a divisor and two diameters and hand
''' them to the two-point overload, which samples ReturnYatP at zero load and at per_D.
''' ModifyStandarUnits reads MaterialTable and must run after a preset assigns its values. Arrays
''' are saved by WritePileSettlementAcceptanceToXML, whose upper-bound element the reader needs
''' before any criterion element.
''' </summary>
Module FailureCriteria
''' <summary>
''' Holds the coefficients of one criterion plus display flags; the instance methods build the curve
''' and the Shared functions only map failure-type numbers to text.
''' </summary>
Public Class CriterionSettings
    ''' <summary>
    ''' Every preset leaves this empty; it is saved and read under the element "Name".
    ''' </summary>
    Public Name As String = ""
    '''<summary>Pile Diameter Displacement Factor for the allowable settlement.</summary>
    Public InterceptTerm As Double = 0
    '''<summary>distance factor for average shaft resistance allowable settmenent.</summary>
    Public FirstCoefficient As Double = 0
    '''<summary>Measured Elastic Length factor for the allowable settlement.</summary>
    Public Modulus As Double = 100
    '''<summary>distance factor for average end bearing allowable settmenent.</summary>
    Public SecondCoefficient As Double
    '''<summary> save which pile diameter to use: 0= average, 1=tip, 2=largest</summary>
    Public DplateType As Integer = 0
    '''<summary>To determine the Allowable Load from the load-settlement curve. Deprecated: the criteria determination is now automated and cannot be set by the user.</summary>
    ''' <remarks>this parameter is used for validation on creation time.</remarks>
    Public DetermineLoad As Boolean = False
    ''' <summary>
    ''' Among the presets only SetFrom_Elastic turns this on; it is copied and persisted but not
    ''' read by the curve methods here.
    ''' </summary>
    Public IsUltimateCriterion As Boolean = False
    ''' <summary>Active criteria is used in the project and will affect the output.</summary>
    Public IsActive As Boolean = True
    ''' <summary>Visible criteria is displayed in the output. the IsActive should be true for being visible.</summary>
    Public IsVisible As Boolean = True
    ''' <summary>For Peizometer tests, maximum tolerated net settlement due to downdrag is a criteria</summary>
    Public HasMaxNetSettlement As Boolean
    ''' <summary>
    ''' Upper limit applied to the load-independent part of the settlement in ReturnYatP when
    ''' HasMaxNetSettlement is on; ModifyStandarUnits rescales it together with InterceptTerm.
    ''' </summary>
    Public MaxNetSettlement As Double

#Region "Failure Criteria Types"

    ''' <summary>
    ''' Type numbers 0 to 36 are the keys of every lookup function at the end of the class; the
    ''' loops there run from FailureType0 to FailureType36, so a new type needs a constant, a case
    ''' in each Select and a new loop bound.
    ''' </summary>
    Public Const FailureType0 As Integer = 0
    Public Const FailureType1 As Integer = 1
    Public Const FailureType2 As Integer = 2
    Public Const FailureType3 As Integer = 3
    Public Const FailureType4 As Integer = 4
    Public Const FailureType5 As Integer = 5
    Public Const FailureType6 As Integer = 6
    Public Const FailureType7 As Integer = 7
    Public Const FailureType8 As Integer = 8
    Public Const FailureType9 As Integer = 9
    Public Const FailureType10 As Integer = 10
    Public Const FailureType11 As Integer = 11
    Public Const FailureType12 As Integer = 12
    Public Const FailureType13 As Integer = 13
    Public Const FailureType14 As Integer = 14
    Public Const FailureType15 As Integer = 15
    Public Const FailureType16 As Integer = 16
    Public Const FailureType17 As Integer = 17
    Public Const FailureType18 As Integer = 18
    Public Const FailureType19 As Integer = 19
    Public Const FailureType20 As Integer = 20
    Public Const FailureType21 As Integer = 21
    Public Const FailureType22 As Integer = 22
    Public Const FailureType23 As Integer = 23
    Public Const FailureType24 As Integer = 24
    Public Const FailureType25 As Integer = 25
    Public Const FailureType26 As Integer = 26
    Public Const FailureType27 As Integer = 27
    Public Const FailureType28 As Integer = 28
    Public Const FailureType29 As Integer = 29
    Public Const FailureType30 As Integer = 30
    Public Const FailureType31 As Integer = 31
    Public Const FailureType32 As Integer = 32
    Public Const FailureType33 As Integer = 33
    Public Const FailureType34 As Integer = 34
    Public Const FailureType35 As Integer = 35
    Public Const FailureType36 As Integer = 36

#End Region

    '''<summary> For ICC_AC358 where defining skin nad tip resistance, the top soil layers with negative friction is ignore</summary>
    '''<remarks> use a negative slope to define. used only in CCO_ICC_AC358 and IsFromSlope=True</remarks>
    Public DefineFromSlope As Boolean
    ''' <summary>
    ''' Not used in ReturnYatP; it is scaled by ModifyStandarUnits, copied, and persisted under the
    ''' element "Slope". The line after the ButlerHoy preset's comment gives its value as a fraction
    ''' of dL/dp.
    ''' </summary>
    Public mSlope As Double

#Region "Load Test Failure Criteria"

    '''<summary>Code of FHWADFLT2 failure criterion </summary>
    ''' <remarks>if not 0 is FHWADFLT2 otherwise custom</remarks>
    Public MaxLoadTestCriteriaCode_FHWADFLT2 As Integer = 0

    ''' <summary>
    ''' Persisted as a 32-bit ARGB integer; ReadFromXML falls back to red when the element is
    ''' absent.
    ''' </summary>
    Public MyColor As Color
#End Region

#Region "AXIAL FHWADEEP Criteria Definition"
#Region "Criteria type - legacy definitions"

    ''' <summary>
    ''' Integer option numbers 0 to 12; unlike the FailureType constants, no lookup function in this
    ''' class reads them.
    ''' </summary>
    Public Const Option0 As Integer = 0
    Public Const Option1 As Integer = 1
    Public Const Option2 As Integer = 2
    Public Const Option3 As Integer = 3
    Public Const Option4 As Integer = 4
    Public Const Option5 As Integer = 5
    Public Const Option6 As Integer = 6
    Public Const Option7 As Integer = 7
    Public Const Option8 As Integer = 8
    Public Const Option9 As Integer = 9
    Public Const Option10 As Integer = 10
    Public Const Option11 As Integer = 11
    Public Const Option12 As Integer = 12

    ''' <summary>
    ''' Short codes paired with the label strings below; several equal the lookup results, for
    ''' example Displacement12mmCode equals GetFailureCriteriaCode(FailureType5).
    ''' </summary>
    Public Const UnknownCode As String = "UNK"
    Public Const Displacement10PercentCode As String = "10percentD"
    Public Const Displacement12mmCode As String = "12mmD"
    Public Const DesignLoad150Code As String = "150DL"
    Public Const DesignLoad200Code As String = "200DL"
    Public Const Displacement25mmCode As String = "25mmD"
    Public Const Displacement50mmCode As String = "50mmD"
    Public Const Displacement5PercentCode As String = "5percentD"
    Public Const DesignLoadCode As String = "DL"
    Public Const LoadFrameCapacityCode As String = "LFC"
    Public Const OtherCode As String = "OTH"
    Public Const Other2Code As String = "OTH2"
    Public Const UltimateCapacityCode As String = "UC"

    Public Const UnknownLabel As String = "Unknown"
    Public Const Displacement10PercentDescription As String = "10% Pile Diameter Displacement"
    Public Const Displacement12mmDescription As String = "0.5 inch (12mm) Displacement"
    Public Const DesignLoad150Description As String = "150% Design Load"
    Public Const DesignLoad200Description As String = "200% Design Load"
    Public Const Displacement25mmDescription As String = "1 inch (25mm) Displacement"
    Public Const Displacement50mmDescription As String = "2 inch (50 mm) Displacement"
    Public Const Displacement5PercentDescription As String = "5% Pile Diameter Displacement"
    Public Const DesignLoadDescription As String = "Design Load"
    Public Const LoadFrameCapacityDescription As String = "Load Frame Capacity"
    Public Const OtherDescription As String = "Other"
    Public Const Other2Description As String = "Other 2"
    Public Const UltimateCapacityDescription As String = "Ultimate Capacity"

#End Region

#End Region


#Region "Allowable Load determination"

    ''' <summary>
    ''' Replaces whatever array the caller passed with exactly two new criteria: index 0 from the
    ''' elastic preset and index 1 from the ICC AC358 preset, both built with the same
    ''' Active_Capacity.
    ''' </summary>
    Public Sub SetDefaultCriteria(ByRef CritArray() As CriterionSettings, ByRef Active_Capacity As Integer)
        'modified on 18/9/06

        ReDim CritArray(1)
        Dim i As Integer
        For i = 0 To 1
            CritArray(i) = New CriterionSettings
            CritArray(i).SetCriteria(i, Active_Capacity)
        Next i

    End Sub
    ''' <summary>
    ''' Dispatches a preset number to one SetFrom_ routine; values outside 0 to 4 match no case and
    ''' leave the object as it is. Only 0 and 1 are reached from SetDefaultCriteria.
    ''' </summary>
    Public Sub SetCriteria(ByRef i As Integer, ByRef Active_Capacity As Integer)
        Select Case i
            Case 0 'Elastic Criteria
                SetFrom_Elastic()
            Case 1 'ICC AC358 Criteria
                SetFrom_ICC_AC358(Active_Capacity)

            Case 2 'Axial Davisson Criteria

                SetFrom_Davisson(Active_Capacity)

            Case 3 'NYC 2011-011

                SetFrom_NYC_2011_011(Active_Capacity)

            Case 4 'Butler Hoy 2002

                SetFrom_ButlerHoy(Active_Capacity)

        End Select

    End Sub

    ''' <summary>
    ''' Unlike the other presets, this one does not call ModifyStandarUnits, so its values stay in
    ''' the base units. It is created inactive and invisible; Add uses it as the template for every
    ''' new criterion.
    ''' </summary>
    Public Sub SetFrom_Elastic()
        'modified on 18/9/06

        FirstCoefficient = 4
        Modulus = 0.5
        InterceptTerm = 4
        SecondCoefficient = 4
        Name = ""
        DplateType = 1
        ' Integer 1 converts to True when assigned to a Boolean field, and 0 to False; the presets
        ' rely on this throughout.
        DetermineLoad = 1

        IsUltimateCriterion = 1

        HasMaxNetSettlement = 1
        MaxNetSettlement = 1.5 'inch

        DefineFromSlope = 1
        IsActive = False
        IsVisible = False
        MyColor = Drawing.Color.LightGray
    End Sub

    ''' <summary>
    ''' SecondCoefficient is left untouched, so on a new object it stays 0 and the shaft diameter
    ''' does not enter the offset in ReturnYatP.
    ''' </summary>
    Public Sub SetFrom_ICC_AC358(ByRef Active_Capacity As Integer)
        'modified on 18/9/06

        Name = ""

        InterceptTerm = 0.025 'inch

        FirstCoefficient = 0.6666
        Modulus = 100 'unknown

        DplateType = 0


        'must be set from the Fhwa Deep LFC
        DetermineLoad = 0
        IsUltimateCriterion = 0
        HasMaxNetSettlement = 1
        MaxNetSettlement = 1.5 'inch

        'conrvert above standard units is active capacity is different
        ModifyStandarUnits(Active_Capacity)



        MyColor = Drawing.Color.DarkGreen


        DefineFromSlope = 1

    End Sub

    ''' <summary>
    ''' Uses the largest plate diameter (DplateType 2) and a shaft coefficient of 1000, so with a
    ''' typical positive shaft diameter the offset is usually well above MaxNetSettlement and the
    ''' cap decides the offset.
    ''' </summary>
    Public Sub SetFrom_Davisson(ByRef Active_Capacity As Integer)
        'modified on 18/9/06
        Name = ""

        InterceptTerm = (12 + 3.8) / 120 / 1.7 'inch

        FirstCoefficient = 4
        SecondCoefficient = 1000
        Modulus = 120 ' inch


        DplateType = 2
        DetermineLoad = 0
        IsUltimateCriterion = 0
        HasMaxNetSettlement = 1
        MaxNetSettlement = 1.5 'inch

        'conrvert above standard units is active capacity is different
        ModifyStandarUnits(Active_Capacity)

        MyColor = Drawing.Color.Green

        DefineFromSlope = 1

    End Sub

    ''' <summary>
    ''' Same pattern as the ICC AC358 preset but with the tip plate and the net-settlement cap off,
    ''' so ReturnYatP uses the full offset.
    ''' </summary>
    Public Sub SetFrom_NYC_2011_011(ByRef Active_Capacity As Integer)

        Name = ""

        'it is for average deflection
        InterceptTerm = 0.3048 / 1.7 'inch

        FirstCoefficient = 0.6666 ' 2*(0.25)^0.25/pi/0.38
        Modulus = 100.0 ' inch

        Modulus = 100.0 ' inch
        'it is for tip displacement (not average, not largest)
        DplateType = 1
        DetermineLoad = 0
        IsUltimateCriterion = 0
        HasMaxNetSettlement = 0
        MaxNetSettlement = 1.5 'inch

        'conrvert above standard units is active capacity is different
        ModifyStandarUnits(Active_Capacity)

        MyColor = Drawing.Color.Green

        DefineFromSlope = 1

    End Sub

    ''' <summary>
    ''' The only preset that sets mSlope before ModifyStandarUnits, so 0.02 is scaled by both the
    ''' displacement ratio and the section-modulus ratio.
    ''' </summary>
    Public Sub SetFrom_ButlerHoy(ByRef Active_Capacity As Integer)

        Name = ""

        'it is for average deflection
        InterceptTerm = 1.0 'inch

        FirstCoefficient = 0.6666 ' 2*(0.25)^0.25/pi/0.38
        Modulus = 100.0 ' inch,

        Modulus = 100.0 ' inch

        'it is for tip displacement (not average, not largest)
        DplateType = 1

        DetermineLoad = 0
        IsUltimateCriterion = 0
        HasMaxNetSettlement = 1
        MaxNetSettlement = 1.5 'inch

        DefineFromSlope = 0
        'it is a fraction of dL/dp
        mSlope = 0.02
        'conrvert above standard units is active capacity is different
        ModifyStandarUnits(Active_Capacity)

        MyColor = Drawing.Color.Green

    End Sub


    ''' <summary>
    ''' Active_Capacity is a 1-based index into MaterialTable; 0 or 1 means the base entry and
    ''' nothing changes. Otherwise lengths scale by Dx(0)/Dx(k-1); for example Dx values of 2 and
    ''' 0.5 give a ratio of 4, turning InterceptTerm 0.025 into 0.1 and MaxNetSettlement 1.5 into 6.
    ''' FirstCoefficient, SecondCoefficient and Modulus are not scaled.
    ''' </summary>
    Public Sub ModifyStandarUnits(ByRef Active_Capacity As Integer)

        'the above limit and included standard units are all in inch and ton
        'so if other units are different, above limits should be converted

        If Active_Capacity <= 1 Then Exit Sub
        Dim Ratio As Double
        Ratio = MaterialTable(0).Dx / MaterialTable(Active_Capacity - 1).Dx

        InterceptTerm *= Ratio
        MaxNetSettlement *= Ratio
        ' mSlope also takes the ratio of the two section moduli on top of the displacement ratio.
        mSlope *= Ratio * MaterialTable(0).SectionModulus / MaterialTable(Active_Capacity - 1).SectionModulus

    End Sub
    ''' <summary>
    ''' Scales only InterceptTerm by the conversion's Dx factor; the cap, the coefficients and
    ''' mSlope keep their values.
    ''' </summary>
    Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion)
        InterceptTerm *= Utemp.Dx
    End Sub

    ''' <summary>
    ''' Returns, boxed as Object, the settlement y = offset + P / D, where the offset is
    ''' InterceptTerm + FirstCoefficient·bpfactor + SecondCoefficient·bsfactor and D is the divisor
    ''' the SetPYgraph overloads pass in. The callers pass a plate diameter as bpfactor and a shaft
    ''' diameter as bsfactor.
    ''' </summary>
    Public Function ReturnYatP(ByRef P As Double, ByRef bpfactor As Double, ByRef bsfactor As Double, ByRef D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Object

        'modified on 20/9/06
        Dim y As Double
        y = InterceptTerm + FirstCoefficient * bpfactor + SecondCoefficient * bsfactor + P / D

        ' The cap limits only the offset: with an offset of 2.0, MaxNetSettlement 1.5 and P / D
        ' 0.3, y becomes 1.5 + 0.3 = 1.8 instead of 2.3. The outer Min never exceeds the uncapped
        ' y, so an offset below the cap is kept.
        If HasMaxNetSettlement Then y = Math.Min(Math.Min(InterceptTerm + FirstCoefficient * bpfactor + SecondCoefficient * bsfactor, Me.MaxNetSettlement) + P / D, y)

        ' When DefineFromSlope is on, both the offset and the cap are discarded and the line
        ' passes through the origin.
        If DefineFromSlope Then y = P / D
        Return y

    End Function


    ''' <summary>
    ''' Unpacks the response's y and P arrays and forwards them ByRef, so the arrays built by
    ''' SetPYgraph become the response's new curve.
    ''' </summary>
    Public Sub SetPYgraphPYresponse(ByRef AxialRes As MOD_HelicalPileResults.PYresponse, ByRef per_D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Derived_Pile As MOD_Helical.Helical_Pile, ByRef Anchor As MOD_Helical.Helical_Anchor, ByRef AxialCapacity As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal Sect As Integer, ByRef SplineMyPileSections As MOD_HelicalPileResults.HelicalPileResults)
        ' with (0,0) as the first point (for Settlement calculations)
        Call Me.SetPYgraph(AxialRes.y, AxialRes.P, per_D, GeneralInfo, Derived_Pile, Anchor, AxialCapacity, Sect, SplineMyPileSections)
    End Sub

    ''' <summary>
    ''' Same unpacking for the non-helical path; the arrays SetPYgraphNH creates replace AxialRes.y
    ''' and AxialRes.P.
    ''' </summary>
    Public Sub SetPYgraphPYresponseNH(ByRef AxialRes As MOD_HelicalPileResults.PYresponse, ByRef per_D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Derived_Pile As MOD_Helical.Helical_Pile, ByRef AxialCapacity As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal Sect As Integer, ByRef ProP As Integer, ByRef SplineMyPileSections As MOD_HelicalPileResults.HelicalPileResults, ByRef Project As CountryLookup.ProjectModel)
        ' with (0,0) as the first point (for Settlement calculations)
        Call Me.SetPYgraphNH(AxialRes.y, AxialRes.P, per_D, GeneralInfo, Derived_Pile, AxialCapacity, Sect, ProP, SplineMyPileSections, Project)
    End Sub

    ''' <summary>
    ''' For a helical pile the divisor comes from Kaxial_Shaft over Lfix + Lfree, the shaft term is
    ''' the anchor diameter or the grout diameter when grouted, and the plate term is picked by
    ''' DplateType.
    ''' </summary>
    Public Sub SetPYgraph(ByRef PDA() As Double, ByRef PDL() As Double, ByRef per_D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Derived_Pile As MOD_Helical.Helical_Pile, ByRef Anchor As MOD_Helical.Helical_Anchor, ByRef AxialCapacity As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal Sect As Integer, ByRef SplineMyPileSections As MOD_HelicalPileResults.HelicalPileResults)
        Dim Lfix As Double
        Dim D As Double
        Dim Dplate As Double
        Dim i As Integer
        PDA = Nothing
        PDL = Nothing
        D = Anchor.Dp
        If Derived_Pile.ShaftIsGrouted Then D = Derived_Pile.ShaftGroutDiameter

        ' Lexternal + 100 and the corrosion setting are passed straight through to Kaxial_Shaft;
        ' the result, not a length, becomes the lfix divisor in ReturnYatP.
        Lfix = Derived_Pile.Kaxial_Shaft(Sect, Anchor, Derived_Pile.Lfix + Derived_Pile.Lfree, AxialCapacity, GeneralInfo, AxialCapacity.Settlement_IncludeCorrosion, False, Derived_Pile.Lexternal + 100, SplineMyPileSections)

        ' A DplateType outside 0 to 2 matches no case and leaves Dplate at 0, so the
        ' FirstCoefficient term drops out of the offset.
        Select Case Me.DplateType
            Case 0 'average
                For i = 0 To Derived_Pile.MyPlates.GetUpperBound(0)
                    Dplate += Derived_Pile.MyPlates(i).D
                Next i
                ' The upper bound plus one is the plate count; for plates of 10 and 14 the average
                ' is 12.
                Dplate /= (1 + Derived_Pile.MyPlates.GetUpperBound(0))
            Case 1 'tip
                ' Plate index 0 is treated as the tip plate.
                Dplate = Derived_Pile.MyPlates(0).D
            Case 2 'largest
                For i = 0 To Derived_Pile.MyPlates.GetUpperBound(0)
                    ' Starting from 0 is enough because Math.Max keeps any positive plate
                    ' diameter.
                    Dplate = Math.Max(Dplate, Derived_Pile.MyPlates(i).D)
                Next i
        End Select


        Call Me.SetPYgraph(PDA, PDL, per_D, GeneralInfo, Dplate, D, Lfix)

    End Sub

    ''' <summary>
    ''' Builds a two-point curve: load 0 and load per_D, each with the settlement from ReturnYatP.
    ''' With an offset of 0.5, lfix 100 and per_D 50 the result is PDL {0, 50} and PDA {0.5, 1.0};
    ''' with DefineFromSlope on, PDA is {0, 0.5}.
    ''' </summary>
    Public Sub SetPYgraph(ByRef PDA() As Double, ByRef PDL() As Double, ByRef per_D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef bpfactor As Double, ByRef bsfactor As Double, ByRef lfix As Double)

        ReDim PDA(1)
        ReDim PDL(1)

        PDA(0) = ReturnYatP(0, bpfactor, bsfactor, lfix, GeneralInfo)
        PDA(1) = ReturnYatP(per_D, bpfactor, bsfactor, lfix, GeneralInfo)

        PDL(0) = 0
        PDL(1) = per_D

    End Sub
    ''' <summary>
    ''' For a non-helical pile the shaft term is the average shaft diameter and the plate term is
    ''' the tip plate diameter. The divisor is the series combination of per-segment values from
    ''' Kaxial_NH.
    ''' </summary>
    Public Sub SetPYgraphNH(ByRef PDA() As Double, ByRef PDL() As Double, ByRef per_D As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Derived_Pile As MOD_Helical.Helical_Pile, ByRef AxialCapacity As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal Sect As Integer, ByRef ProP As Integer, ByRef SplineMyPileSections As MOD_HelicalPileResults.HelicalPileResults, ByRef Project As CountryLookup.ProjectModel)
        Dim Lfree As Double
        Dim dia As Double
        Dim Lfix As Double
        Dim i As Integer
        Dim dd As Double
        PDA = Nothing
        PDL = Nothing

        'Average Diameter Calculation
        For i = 0 To SplineMyPileSections.StressPoints(0).D_Shaft.GetUpperBound(0)
            dia += SplineMyPileSections.StressPoints(0).D_Shaft(i)
        Next i
        dia /= (SplineMyPileSections.StressPoints(0).D_Shaft.GetUpperBound(0) + 1)

        ' One entry per segment between consecutive stress points, so n points give n - 1
        ' segments.
        Dim D(SplineMyPileSections.StressPoints(0).D_Shaft.GetUpperBound(0) - 1) As Double
        For i = 0 To SplineMyPileSections.StressPoints(0).D_Shaft.GetUpperBound(0) - 1
            dd = PileAnalysisModule4.StressPointDistanceFromNodes(i, i + 1, SplineMyPileSections.StressPoints(Sect))
            ' For a section flagged IsTampered, Kaxial_NH receives the ratio of Fy at this
            ' position along the section to the section's base Fy; other sections pass NaN and
            ' False instead.
            If Derived_Pile.Li(SplineMyPileSections.StressPoints(Sect).Lid(i)).IsTampered Then
                Dim FyRatio As Object = CountryLookup.NonHelicalSections(SplineMyPileSections.StressPoints(Sect).NHsectionID(i)).Fy(SplineMyPileSections.StressPoints(Sect).percentageL(i), Derived_Pile.Li(SplineMyPileSections.StressPoints(Sect).Lid(i)).PreviousSection, True) / CountryLookup.NonHelicalSections(SplineMyPileSections.StressPoints(Sect).NHsectionID(i)).Fy
                D(i) = Derived_Pile.Kaxial_NH(CountryLookup.NonHelicalSections()(SplineMyPileSections.StressPoints(Sect).NHsectionID(i)), Project, dd, GeneralInfo, ProP, True, FyRatio)
            Else
                D(i) = Derived_Pile.Kaxial_NH(CountryLookup.NonHelicalSections()(SplineMyPileSections.StressPoints(Sect).NHsectionID(i)), Project, dd, GeneralInfo, ProP, False, Single.NaN)
            End If
            ' Adds 1000 / k for each segment and skips values of 0.005 or less. Segments of 200
            ' and 300 give 5 + 3.333 = 8.333.
            If D(i) > 0.005 Then Lfree = Lfree + 1000 / D(i)
        Next i

        ' Inverting the sum gives the series value; for the example, 1000 / 8.333 = 120, the same
        ' as 1 / (1/200 + 1/300). If every segment is skipped, Lfree stays 0, Double division
        ' yields Infinity, and P / Lfix in ReturnYatP becomes 0.
        Lfix = 1000 / Lfree
        Call Me.SetPYgraph(PDA, PDL, per_D, GeneralInfo, Derived_Pile.MyTipPlate.D, dia, Lfix)

    End Sub

    ''' <summary>
    ''' Copies every instance field into places, creating the target when it is Nothing; because
    ''' places is ByRef, the caller's variable receives the new object. Value fields are assigned
    ''' one by one, so later edits to either object do not affect the other.
    ''' </summary>
    Public Sub copy(ByRef places As CriterionSettings)

        If places Is Nothing Then
            places = New CriterionSettings
        End If

        places.Name = Me.Name
        places.InterceptTerm = Me.InterceptTerm
        places.FirstCoefficient = Me.FirstCoefficient
        places.SecondCoefficient = Me.SecondCoefficient
        places.DetermineLoad = Me.DetermineLoad
        places.DplateType = Me.DplateType
        places.IsActive = Me.IsActive
        places.IsVisible = Me.IsVisible

        places.IsUltimateCriterion = Me.IsUltimateCriterion
        places.Modulus = Me.Modulus
        places.MyColor = Me.MyColor

        places.HasMaxNetSettlement = Me.HasMaxNetSettlement
        places.MaxNetSettlement = Me.MaxNetSettlement

        places.DefineFromSlope = Me.DefineFromSlope
        places.mSlope = Me.mSlope

        'load Test criteria
        places.MaxLoadTestCriteriaCode_FHWADFLT2 = Me.MaxLoadTestCriteriaCode_FHWADFLT2

    End Sub

    ''' <summary>
    ''' Gives places a new array of the same length as origin; after Erase and ReDim every slot is
    ''' Nothing, so each element gets a new object from the single-item copy. An origin of Nothing
    ''' leaves places as Nothing, and each origin element must be non-Nothing.
    ''' </summary>
    Public Sub copy(ByVal origin() As CriterionSettings, ByRef places() As CriterionSettings)
        Dim Imax As Integer = -1
        Dim i As Integer
        Erase places
        If Not origin Is Nothing Then
            Imax = origin.GetUpperBound(0)
            ReDim Preserve places(Imax)
            For i = 0 To Imax
                origin(i).copy(places(i))
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Appends one elastic-preset criterion; a Nothing array becomes a one-element array.
    ''' </summary>
    Public Sub Add(ByRef places() As CriterionSettings)
        Dim Imax As Integer = -1
        If Not places Is Nothing Then
            Imax = places.GetUpperBound(0)
        End If
        Imax += 1
        ReDim Preserve places(Imax)
        places(Imax) = New CriterionSettings
        places(Imax).SetFrom_Elastic()
    End Sub

    ''' <summary>
    ''' Removes index i by copying the values of each later element into the one before and then
    ''' dropping the last slot. The objects keep their identity, so a reference held to places(i)
    ''' afterwards shows the values of the former i + 1. Deleting from a one-element array erases it
    ''' whatever i is.
    ''' </summary>
    Public Sub Delete(ByRef places() As CriterionSettings, ByRef i As Integer)
        Dim Imax As Integer
        Dim myi As Integer
        If Not places Is Nothing Then
            Imax = places.GetUpperBound(0)
            If Imax = 0 Then
                Erase places
            Else
                ' Deleting index 0 of three shifts the values of 1 and 2 into 0 and 1; when i is
                ' the last index the loop does not run and only the trim happens.
                For myi = i To Imax - 1
                    places(myi + 1).copy(places(myi))
                Next myi

                Imax -= 1
                ReDim Preserve places(Imax)
            End If
        End If
    End Sub
#End Region
#Region "Write and read Pile_Acceptance to XML Setting File"

    ''' <summary>
    ''' Writes one criterion as a pile_Deep_acceptance element whose ID attribute the reader uses as
    ''' the array index. Numbers and Booleans go through Visual Basic's implicit string conversion,
    ''' so Booleans are written as True or False.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

        w.WriteStartElement("pile_Deep_acceptance")

        w.WriteAttributeString("ID", ID)

        w.WriteElementString("Name", Me.Name)

        'SETTLEMENT CRITERIA
        w.WriteElementString("bP", Me.InterceptTerm)
        w.WriteElementString("mpD", Me.FirstCoefficient)
        w.WriteElementString("mEL", Me.Modulus)
        w.WriteElementString("bS", Me.SecondCoefficient)

        w.WriteElementString("DplateType", Me.DplateType)

        w.WriteElementString("DetermineLoad", Me.DetermineLoad)

        w.WriteElementString("IsUltimateCriterion", Me.IsUltimateCriterion)

        w.WriteElementString("IsActive", Me.IsActive)
        w.WriteElementString("IsVisible", Me.IsVisible)

        'color is saved as an Int32        
        w.WriteElementString("MyColor", Me.MyColor.ToArgb)

        w.WriteElementString("HasMaxNetSettlement", Me.HasMaxNetSettlement)
        w.WriteElementString("MaxNetSettlement", Me.MaxNetSettlement)

        w.WriteElementString("DefineFromSlope", Me.DefineFromSlope)
        w.WriteElementString("Slope", Me.mSlope)


        'Failure criteria Done
        w.WriteElementString("MaxLoadTestCriteriaCode_FHWADFLT2", Me.MaxLoadTestCriteriaCode_FHWADFLT2)

        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Sets the color, cap and slope fields first so that a node without those elements still ends
    ''' with these values; any other field missing from the node keeps what the object already held.
    ''' Unknown element names are ignored.
    ''' </summary>
    Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
        Me.MyColor = Drawing.Color.Red
        Me.HasMaxNetSettlement = 1
        Me.MaxNetSettlement = 1.5
        Me.DefineFromSlope = 1
        Me.mSlope = 0.02
        For Each x As Xml.XmlNode In XL.ChildNodes
            Select Case x.LocalName
                Case "Name"
                    Me.Name = x.InnerText
                Case "bP"
                    ' The implicit conversion from text throws when the content is not a valid
                    ' number or Boolean for the target field.
                    Me.InterceptTerm = x.InnerText
                Case "mpD"
                    Me.FirstCoefficient = x.InnerText
                Case "mEL"
                    Me.Modulus = x.InnerText
                Case "bS"
                    Me.SecondCoefficient = x.InnerText
                Case "DplateType"
                    Me.DplateType = x.InnerText
                Case "DetermineLoad"
                    Me.DetermineLoad = x.InnerText
                Case "IsUltimateCriterion"
                    Me.IsUltimateCriterion = x.InnerText
                Case "IsActive"
                    Me.IsActive = x.InnerText
                Case "IsVisible"
                    Me.IsVisible = x.InnerText

                Case "MyColor"
                    'as an int32
                    Dim argbInt As Int32 = x.InnerText
                    Me.MyColor = Color.FromArgb(argbInt)

                Case "HasMaxNetSettlement"
                    Me.HasMaxNetSettlement = x.InnerText
                Case "MaxNetSettlement"
                    Me.MaxNetSettlement = x.InnerText

                Case "DefineFromSlope"
                    Me.DefineFromSlope = x.InnerText
                Case "Slope"
                    Me.mSlope = x.InnerText


                    'FAILURE criteria done
                Case "MaxLoadTestCriteriaCode_FHWADFLT2"
                    Me.MaxLoadTestCriteriaCode_FHWADFLT2 = x.InnerText

            End Select
        Next

    End Sub

    ''' <summary>
    ''' NoOfCriteria holds the upper bound, not the count: two criteria write 1, and a Nothing array
    ''' writes -1. Each child gets its array index as ID.
    ''' </summary>
    Public Sub WritePileSettlementAcceptanceToXML(ByRef a As Xml.XmlWriter, ByVal b As CriterionSettings(), ByRef XmlStr As String)

        a.WriteStartElement(XmlStr)
        a.WriteAttributeString("ID", XmlStr)

        Dim n As Integer = -1
        If Not b Is Nothing Then
            n = b.GetUpperBound(0)
            a.WriteElementString("NoOfCriteria", n)
            Dim i As Integer
            For i = 0 To n
                b(i).WriteToXML(a, i)
            Next i
        Else
            a.WriteElementString("NoOfCriteria", n)
        End If

        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Relies on NoOfCriteria appearing before the criterion elements, which the writer guarantees,
    ''' because the array is sized there. A value of -1 gives a zero-length array rather than
    ''' Nothing, and indices with no matching ID stay Nothing.
    ''' </summary>
    Public Sub ReadPileSettlementAcceptanceFromXML(ByRef XL As Xml.XmlNode, ByRef b() As CriterionSettings)

        Erase b
        Dim Ncrit As Integer
        Dim i As Integer
        For Each x As Xml.XmlNode In XL.ChildNodes

            Select Case x.LocalName
                Case "NoOfCriteria"

                    Ncrit = x.InnerText
                    ReDim b(Ncrit)

                Case "pile_Deep_acceptance"
                    ' The ID must lie between 0 and the stored upper bound, otherwise the
                    ' assignment below raises an index error.
                    i = x.Attributes("ID").InnerText
                    b(i) = New CriterionSettings
                    b(i).ReadFromXML(x)
            End Select
        Next

    End Sub

#End Region

#Region "Single Point on Curve Methods"

    ''' <summary>
    ''' Scans the curve segment by segment for the first slope dy/dP at or above MinSlope and
    ''' returns True, filling AtSlopeY and AtSlopePy from Find_VALinBetweenX. If no segment
    ''' qualifies, the last point is returned with False.
    ''' </summary>
    Public Function FindPYatSlope(ByRef MyPy As MOD_HelicalPileResults.PYresponse, ByRef MinSlope As Double, ByRef AtSlopeY As Double, ByRef AtSlopePy As Double) As Boolean

        Dim Slope As Double
        Dim Pxmin As Double
        Dim i As Integer
        For i = 1 To MyPy.y.Count - 1

            ' A repeated load with a changed settlement gives an infinite Double slope, which
            ' passes the test below.
            Slope = (MyPy.y(i) - MyPy.y(i - 1)) / (MyPy.P(i) - MyPy.P(i - 1))

            If Slope >= MinSlope Then
                ' The arguments are MinSlope, the previous segment's slope (0 before the first
                ' segment), the curve value three points back clamped to index 0, this segment's
                ' slope and the value at i - 1.
                AtSlopeY = Find_VALinBetweenX(MinSlope, Pxmin, MyPy.y(Math.Max(i - 3, 0)), Slope, MyPy.y(i - 1))
                AtSlopePy = Find_VALinBetweenX(MinSlope, Pxmin, MyPy.P(Math.Max(i - 3, 0)), Slope, MyPy.P(i - 1))
                Return True
            End If
            ' Kept so that the next segment's interpolation receives this segment's slope.
            Pxmin = Slope
        Next i

        AtSlopeY = MyPy.y(MyPy.y.Count - 1)
        AtSlopePy = MyPy.P(MyPy.y.Count - 1)
        Return False
    End Function

#End Region

#Region "Failure Criteria Lookup"

    ''' <summary>
    ''' Gets the formatted string for the criterion code.
    ''' </summary>
    Public Shared Function GetFailureCriteriaCode(failureCriteriaType As Integer) As String
        ' Every type from 0 to 36 has a non-empty code, so only numbers outside that range return
        ' an empty string.
        Select Case failureCriteriaType
            Case FailureType0 : Return "NP-1234"
            Case FailureType1 : Return "2x Elastic Recovery"
            Case FailureType2 : Return "Pier_PD"
            Case FailureType3 : Return "CementGroutStrength"
            Case FailureType4 : Return "Load Frame Capacity"
            Case FailureType5 : Return "12mmD"
            Case FailureType6 : Return "50mmD"
            Case FailureType7 : Return "5percentD"
            Case FailureType8 : Return "25mmD"
            Case FailureType9 : Return "10percentD"
            Case FailureType10 : Return "150DL"
            Case FailureType11 : Return "200DL"
            Case FailureType12 : Return "DesignLoad"
            Case FailureType13 : Return "Ralnelor_50_105_Q"
            Case FailureType14 : Return "MaximumLoad"
            Case FailureType15 : Return "MesuredSettlement"
            Case FailureType16 : Return "LTMesuredSettlement"
            Case FailureType17 : Return "NetSettlement"
            Case FailureType18 : Return "Pier_Ldp"
            Case FailureType19 : Return "UPK_MeyerhofShaft"
            Case FailureType20 : Return "UPK_MeyerhofEb"
            Case FailureType21 : Return "UPK_MeyerhofNL"
            Case FailureType22 : Return "UPK_ADM"
            Case FailureType23 : Return "UPK_ADM_R"
            Case FailureType24 : Return "UPK_TIV"
            Case FailureType25 : Return "Sa1"
            Case FailureType26 : Return "Sa2"
            Case FailureType27 : Return "DeepMielitz"
            Case FailureType28 : Return "AC_5PercentPercent"
            Case FailureType29 : Return "AC_10PercentD"
            Case FailureType30 : Return "AC_PIER"
            Case FailureType31 : Return "AC_DOH97"
            Case FailureType32 : Return "AC_NYC2014"
            Case FailureType33 : Return "Elastic_Compression"
            Case FailureType34 : Return "T40"
            Case FailureType35 : Return "Tomlinson"
            Case FailureType36 : Return "DOH"
            Case Else
                'unknown
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Gets the formatted string for the criterion description.
    ''' </summary>
    Public Shared Function GetFailureCriteriaDescription(failureCriteriaType As Integer) As String
        ' Like the code lookup, each of the 37 types returns a non-empty description; other
        ' numbers return an empty string.
        Select Case failureCriteriaType
            Case FailureType0 : Return "NP-1234"
            Case FailureType1 : Return "Twice Elastic Recovery"
            Case FailureType2 : Return "FHWA Pier_PD Package"
            Case FailureType3 : Return "Cement Grout Strength"
            Case FailureType4 : Return "Load Frame Capacity"
            Case FailureType5 : Return "0.5 inch (12mm) Displacement"
            Case FailureType6 : Return "2 inch (50 mm) Displacement"
            Case FailureType7 : Return "5% Pile Diameter Displacement"
            Case FailureType8 : Return "1 inch (25mm) Displacement"
            Case FailureType9 : Return "10% Pile Diameter Displacement"
            Case FailureType10 : Return "150% Design Load"
            Case FailureType11 : Return "200% Design Load"
            Case FailureType12 : Return "Design Load"
            Case FailureType13 : Return "Ralnelor and others 50% of 105% Q"
            Case FailureType14 : Return "Maximum Load"
            Case FailureType15 : Return "Mesured Settlement"
            Case FailureType16 : Return "LongItermMesuredSettlement"
            Case FailureType17 : Return "Net Settlement"
            Case FailureType18 : Return "Pier_Ldp=Ldp/120"
            Case FailureType19 : Return "Meyerhof et al = Shaft Axial Capacity at Failure"
            Case FailureType20 : Return "Meyerhof = Pile Root Axial Capacity at Failure"
            Case FailureType21 : Return "Meyerhof = Rectangular Axial Capacity"
            Case FailureType22 : Return "ADM"
            Case FailureType23 : Return "ADM = recommended design load"
            Case FailureType24 : Return "Tension Inflexion"
            Case FailureType25 : Return "Terzaghi And Pack 1961 Elastic Compression of Column"
            Case FailureType26 : Return "Terzaghi And Pack 1961 End Bearing Downward Displacement"
            Case FailureType27 : Return "Davisson 1972 Limit of Deep Mielitz's System"
            Case FailureType28 : Return "ICC AC358 5% of Pile Diameter Axial Criteria"
            Case FailureType29 : Return "ICC AC358 10% of Pile Diameter Axial Criteria"
            Case FailureType30 : Return "ICC AC358 Piles Integrity Evaluation Report Axial Criteria"
            Case FailureType31 : Return "ICC AC358 NY DOT DOH97 Axial Criteria"
            Case FailureType32 : Return "NY DOH Good Clay NY DOT DOH NYC2014"
            Case FailureType33 : Return "Elastic Compression of Column"
            Case FailureType34 : Return "5% of 0.8D = 4% of pile Diameter"
            Case FailureType35 : Return "Tomlinson 1953 2.5% of Pile Diameter"
            Case FailureType36 : Return "DOH NCHRP 680 Single Pile ''Creeped'' Unit Load"
            Case Else
                'unknown
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Does not check for null / invalid types.
    ''' </summary>
    Public Shared Function IsLegacyFailureCriteria(criterion As Integer) As Boolean
        ' Thirteen types count as legacy: 0, 1, 2, 3, 5 to 9 and 19 to 22.
        Select Case criterion
            Case FailureType0, FailureType3, FailureType2, FailureType19,
                 FailureType20, FailureType21, FailureType22, FailureType1,
                 FailureType5, FailureType6, FailureType7, FailureType8,
                 FailureType9
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Gets the failure criteria type from a user-provided string.
    ''' </summary>
    Public Shared Function GetFailureCriteriaTypeFromCode(criterionString As String) As Integer
        ' Matching is done on the trimmed, upper-cased text, so spacing and case do not matter.
        ' The accepted spellings are not all the upper-cased results of GetFailureCriteriaCode;
        ' for example type 1 is accepted only as TWICEELASTICRECOVERY and type 17 as
        ' NET_SETTLEMENT. A Nothing argument fails at Trim.
        Dim normalizedString As String = criterionString.Trim().ToUpper()
        Select Case normalizedString
            Case "NP-1234" : Return FailureType0
            Case "TWICEELASTICRECOVERY" : Return FailureType1

            Case "PIER_PD" : Return FailureType2
            Case "CEMENTGROUTSTRENGTH" : Return FailureType3
            Case "LOADFRAMECAPACITY" : Return FailureType4

            Case "12MMD" : Return FailureType5
            Case "50MMD" : Return FailureType6
            Case "5PERCENTD" : Return FailureType7
            Case "25MMD" : Return FailureType8
            Case "10PERCENTD" : Return FailureType9
            Case "150DL" : Return FailureType10
            Case "200DL" : Return FailureType11

            Case "DESIGNLOAD" : Return FailureType12
            Case "RALNELOR_50_105_Q" : Return FailureType13
            Case "MAXIMUMLOAD" : Return FailureType14
            Case "MESUREDSETTLEMENT" : Return FailureType15
            Case "LTMESUREDSETTLEMENT" : Return FailureType16
            Case "NET_SETTLEMENT" : Return FailureType17
            Case "PIER_LDP" : Return FailureType18

            Case "UPK_MEYERHOFSHAFT" : Return FailureType19
            Case "UPK_MEYERHOFEB" : Return FailureType20
            Case "UPK_MEYERHOFNL" : Return FailureType21
            Case "UPK_ADM" : Return FailureType22
            Case "UPK_ADM_R" : Return FailureType23
            Case "UPK_TIV" : Return FailureType24

            Case "SA1" : Return FailureType25
            Case "SA2" : Return FailureType26
            Case "DEEPMIELITZ" : Return FailureType27
            Case "AC_5PERCENTPERCENT" : Return FailureType28
            Case "AC_10PERCENTD" : Return FailureType29
            Case "AC_PIER" : Return FailureType30

            Case "AC_DOH97" : Return FailureType31
            Case "AC_NYC2014" : Return FailureType32
            Case "ELASTIC_COMPRESSION" : Return FailureType33
            Case "T40" : Return FailureType34
            Case "TOMLINSON" : Return FailureType35
            Case "DOH" : Return FailureType36

            Case Else : Return -1 'Unknown criteria
        End Select
    End Function

    Public Shared Function IsValidFailureCriteriaCode(criterionString As String) As Boolean
        ' True exactly when the parser maps the text to a type, which follows the parser's
        ' spellings rather than those from GetFailureCriteriaCode.
        Return GetFailureCriteriaTypeFromCode(criterionString) <> -1
    End Function

    ''' <summary>
    ''' Gets the codes of all defined failure criteria.
    ''' </summary>
    Public Shared Function GetAllFailureCriteriaCodes() As List(Of String)
        Dim allCriteria As New List(Of String)

        ' All 37 codes are non-empty, so the list has 37 entries in type order.
        For i = FailureType0 To FailureType36
            Dim code As String = GetFailureCriteriaCode(i)
            If Not String.IsNullOrEmpty(code) Then
                allCriteria.Add(code)
            End If
        Next

        Return allCriteria
    End Function

    Public Shared Function GetAllFailureCriteriaTypes() As Dictionary(Of Integer, String)
        ' Keyed by type number; despite the name, the values are descriptions, one for each of the
        ' 37 types.
        Dim allCriteria As New Dictionary(Of Integer, String)

        For i = FailureType0 To FailureType36
            Dim code As String = GetFailureCriteriaDescription(i)
            If Not String.IsNullOrEmpty(code) Then
                allCriteria.Add(i, code)
            End If
        Next

        Return allCriteria
    End Function

    ''' <summary>
    ''' Gets data for all defined failure criteria (type, code, description, legacy)
    ''' </summary>
    Public Shared Function GetFailureCriteriaTypesAsDataTable() As System.Data.DataTable
        Dim dt As New System.Data.DataTable

        dt.Columns.Add("Type", GetType(Integer))
        dt.Columns.Add("Code", GetType(String))
        dt.Columns.Add("Description", GetType(String))
        dt.Columns.Add("IsLegacy", GetType(Boolean))

        ' The skip below triggers only when both strings are empty, which no type from 0 to 36
        ' produces, so the table gets 37 rows.
        For i = FailureType0 To FailureType36
            Dim code As String = GetFailureCriteriaCode(i)
            Dim description As String = GetFailureCriteriaDescription(i)

            If String.IsNullOrEmpty(code) And String.IsNullOrEmpty(description) Then
                Continue For
            End If


            dt.Rows.Add(New Object() {i, code, description, IsLegacyFailureCriteria(CInt(i))})
        Next

        Return dt
    End Function


    ' Helper method to get criterion info in a specific format
    Public Shared Function GetFailureCriteriaInfo(criterion As Integer) As String
        ' Type 5 gives "12mmD - 0.5 inch (12mm) Displacement"; an unknown number gives " - ".
        Return String.Format("{0} - {1}", GetFailureCriteriaCode(criterion), GetFailureCriteriaDescription(criterion))
    End Function

    ' Get all criteria that contain a specific keyword in their description
    Public Shared Function FindFailureCriteriaByDescription(searchTerm As String) As List(Of KeyValuePair(Of Integer, String))
        Dim results As New List(Of KeyValuePair(Of Integer, String))
        ' The search is a case-insensitive substring match on the trimmed term; "icc ac358"
        ' matches types 28 to 31, and an empty term matches all 37.
        Dim normalizedSearch As String = searchTerm.Trim().ToLower()

        For i = FailureType0 To FailureType36
            If GetFailureCriteriaDescription(i).ToLower().Contains(normalizedSearch) Then
                results.Add(New KeyValuePair(Of Integer, String)(i, GetFailureCriteriaDescription(i)))
            End If
        Next

        Return results
    End Function

    ' Get all legacy criteria
    Public Shared Function GetLegacyFailureCriteriaTypes() As List(Of Integer)
        Dim results As New List(Of Integer)
        ' Returns the 13 legacy types in ascending order.
        For i = FailureType0 To FailureType36
            If IsLegacyFailureCriteria(i) Then
                results.Add(i)
            End If
        Next
        Return results
    End Function

    Public Shared Function GetNonLegacyFailureCriteriaTypes() As List(Of Integer)
        Dim results As New List(Of Integer)
        ' Returns the remaining 24 types in ascending order.
        For i = FailureType0 To FailureType36
            If Not IsLegacyFailureCriteria(i) Then
                results.Add(i)
            End If
        Next
        Return results
    End Function

#End Region
End Class

End Module
