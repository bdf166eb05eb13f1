' Fills this Soil with a fixed set of default parameters chosen by a numeric known-soil code. It
' scales each literal through a unit convertor so the values land in the project's unit system.
' Codes 1 to 18 each have their own branch of literals written in one source unit system, 1 or 2.
' Each branch gets a convertor from that source to MyI.UnitSystem from
' ModMain.DetermineUnitConvertor, multiplies and rounds with its factors and digit counts, and
' passes the soil to MODsoils.ModifyUnits_Soil when the project system differs from the source.
' Codes 19 through ASTMcode_SM instead build a soil through DingoImporter and hand this soil to
' its Copy method. After the branch, zero permeabilities and a zero Eu get fallbacks, and only the
' built-in branches go on to set the drainage flags and call MODsoils.ResetSoilsToRankine.
Partial Module MODsoils
    Partial Public Class Soil
        ''' <summary>
        ''' If not a user defined soil, then set default parameters of the known soil type
        ''' </summary>
        ''' <param name="MyI"></param>
        ''' <param name="MyKnownSoilType"></param>
        ''' <remarks></remarks>
        Public Sub SetParametersFromKnownSoil(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyKnownSoilType As Integer)
            ' Chooses which drainage block runs after the Select: True leads to the undrained
            ' settings, False to the drained ones. Every built-in branch sets it explicitly. The
            ' import branch and unmatched codes leave it False, but for them it is not read,
            ' because ShowMessages also stays False.
            Dim SetAsCohesive As Boolean = False
            ' Nothing in this method displays a message with it; it only records that one of the
            ' built-in branches (codes 1 to 18) ran, and that gates the drainage block at the end.
            ' Unmatched codes and the import branch leave it False.
            Dim ShowMessages As Boolean = False
            ' Carries the factors (Gravity, E, L, SectionModulus, and so on) that scale each
            ' literal, and the digit fields (k, p, o, n, ModulusDigits) that set the rounding
            ' places. It is left unassigned for unmatched codes, and in the import branch it is
            ' assigned only when the project is not in system 2.
            Dim TempU As UnitConversions.UnitConversion
            '
            ' Default Units: kN/m3, kN/m3, deg, kN/m2, kN/m2, kN/m2, , kN/m2,  
            '       m2/s, m2/s, , ,%, % ,      , , , , m/m,       ,       , , deg
            '      g,   gt,   FR, Su,  COH,FRpeak,OCR,Pref,K_nc,K_c,Nkt,m,PI, LL,   PL,ev_knc,ev_kc,ko,Ir,Ip,Cc ,Q   , Cr,Kx,Kz,Bonded_grout, Pressuremeter_crp
            Select Case MyKnownSoilType
                ' This branch writes its literals in unit system 2, so the convertor runs from 2
                ' to the project system and ModifyUnits_Soil is called only when the project is
                ' not in system 2. Case 8 and the import branch follow the same pattern; every
                ' other built-in branch uses system 1 and tests against 1.
                Case 3
                    TempU = ModMain.DetermineUnitConvertor(2, MyI.UnitSystem)
                    ShowMessages = True
                    ' In every built-in branch, FR and FRcv share one angle and FRpeak is given
                    ' separately, equal to FR only for codes 10 and 15.
                    FR = 27
                    FRcv = 27
                    FRpeak = 22
                    ' In all built-in branches, SoilType 1 goes with SetAsCohesive True, and
                    ' SoilType 0 goes with False (codes 10, 13, 14 and 15).
                    SetAsCohesive = True
                    OCR = 1.2
                    nOCR = 0.75
                    v = 0.35
                    rEur = 4.5
                    ' Math.Round with a digit count uses banker's rounding by default, so an exact
                    ' halfway value goes to the even digit. Each quantity uses the TempU digit
                    ' field for its kind: k for gd and gt, p for Su and c, o for Pref, Go and
                    ' kReese, n for Bond, and ModulusDigits for E and Eoed.
                    gd = Math.Round(14.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(16.0# * TempU.Gravity, TempU.k)
                    Su = Math.Round(20.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(100.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(2500.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(6000 * TempU.SectionModulus, TempU.o)
                    ' Must follow the OCR and E assignments, because it reuses the already scaled
                    ' and rounded E. With OCR = 1.2 the OCR term is 1.2^0.6 ≈ 1.116, so with
                    ' TempU.E = 1 an E of 2500 gives an Eoed of about 2789.
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    ' KnownSoilType is written back as the branch's own code, so the soil records
                    ' which defaults it carries. Model is 1 in every built-in branch.
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 3
                    PIindex = 50.0#
                    LLlimit = 90.0#
                    PLlimit = 30.0#
                    e0 = 1.8
                    Cc = 0.35
                    Cr = 0.05
                    ' Permeabilities are rounded to 10 decimal places, a resolution of 1e-10, so
                    ' very small scaled values can fall to zero. The fallback after the Select
                    ' then replaces a zero Kx with 0.0000001 and a zero Kz with 0.00000001.
                    Kx = Math.Round(5.0E-09 * TempU.L, 10)
                    Kz = Math.Round(2.0E-09 * TempU.L, 10)
                    ' Cv is scaled by the square of the length factor and rounded to 4 decimals.
                    ' For example, TempU.L = 2 multiplies the literal by 4.
                    Cv = Math.Round(0.010367999999999999 * TempU.L ^ 2, 4)
                    g70 = 0.0012
                    PYmodel = 6
                    e50 = 0.04
                    Bond = Math.Round(5.0# * TempU.PressureRatio, TempU.n)
                    ' Runs after every field of the branch is filled, so ModifyUnits_Soil receives
                    ' the complete set along with the same convertor. It is skipped when the
                    ' project already uses the source system of these literals.
                    If MyI.UnitSystem <> 2 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 2
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 25
                    FRcv = 25
                    FRpeak = 20
                    SetAsCohesive = True
                    OCR = 1.2
                    nOCR = 0.75
                    v = 0.35
                    rEur = 4.0#
                    gd = Math.Round(95.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(100.0# * TempU.Gravity, TempU.k)
                    Su = Math.Round(400.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(250.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(600.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 2
                    PIindex = 70
                    LLlimit = 110
                    PLlimit = 40
                    e0 = 2
                    Cc = 0.5
                    Cr = 0.07
                    ' Traced with TempU.L = 1: 3.2808e-11 rounds to 0 at 10 places, so after the
                    ' Select Kx becomes 0.0000001. Kz's 1.64e-11 likewise rounds to 0 and becomes
                    ' 0.00000001.
                    Kx = Math.Round(3.2808398950131233E-11 * TempU.L, 10)
                    Kz = Math.Round(1.6404199475065617E-11 * TempU.L, 10)
                    Cv = Math.Round(0.046512000000000005 * TempU.L ^ 2, 4)
                    g70 = 0.0015
                    PYmodel = 6
                    e50 = 0.04
                    Bond = Math.Round(1.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                ' Case Is = 1 is the same test as Case 1; the other Case Is forms in this Select
                ' behave the same way.
                Case Is = 1
                    ' 1 =Compton Clay-Shale
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 33
                    FRcv = 33
                    FRpeak = 21.5
                    SetAsCohesive = True
                    ' Fields that a branch does not assign, such as c, m, e50, kReese or
                    ' fClaySVEslope, keep whatever value the soil held before the call.
                    c = 0.0#
                    ' OCR gets 1.0 here and 1.1 further down this branch; only the later value
                    ' reaches Eoed and stays on the soil.
                    OCR = 1.0
                    nOCR = 0.8
                    gd = Math.Round(117.0# * TempU.Gravity, TempU.k)
                    ' gt takes gd's already converted and rounded value, so the two stay equal and
                    ' no second conversion is applied to gt.
                    gt = gd
                    Su = Math.Round(1000.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(575.0# * TempU.E, TempU.ModulusDigits)
                    ' Go is assigned again later in this branch from a scaled 1200, so this
                    ' unscaled 2000 does not remain.
                    Go = 2000.0#
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 1
                    OCR = 1.1
                    ' Computed after OCR becomes 1.1: 1.1^0.6 ≈ 1.059, so E = 575 with TempU.E = 1
                    ' gives an Eoed of about 608.8.
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    m = 0.8
                    v = 0.2
                    rEur = 5.0#
                    PIindex = 30
                    LLlimit = 50
                    PLlimit = 20
                    ' Only this branch assigns fClaySVEslope; every other code leaves it at its
                    ' prior value.
                    fClaySVEslope = 0.22
                    e0 = 1.02
                    Cc = 0.2
                    Cr = 0.03
                    Kx = Math.Round(1.4468503937007876E-09 * TempU.L, 10)
                    Kz = Math.Round(1.167979002624672E-09 * TempU.L, 10)
                    Cv = Math.Round(0.72744768 * TempU.L ^ 2, 4)
                    g70 = 0.001
                    Go = Math.Round(1200.0# * TempU.SectionModulus, TempU.o)
                    PYmodel = 6
                    e50 = 0.02
                    Bond = Math.Round(5.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 7
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 33
                    FRcv = 33
                    FRpeak = 21.5
                    SetAsCohesive = True
                    nOCR = 0.8
                    gd = Math.Round(120.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    ' This branch sets both c and Su, while several other cohesive branches set
                    ' only Su and leave c as it was.
                    c = Math.Round(200 * TempU.CohesionCoefficient, TempU.p)
                    Su = Math.Round(3000 * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(575.0# * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 7
                    ' Set before Eoed so the OCR term uses 3: 3^0.6 ≈ 1.933, so with TempU.E = 1
                    ' an E of 575 gives about 1111.6.
                    OCR = 3
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    m = 0.8
                    v = 0.2
                    rEur = 5.0#
                    PIindex = 30
                    LLlimit = 50
                    PLlimit = 20
                    e0 = 1.02
                    Cc = 0.2
                    Cr = 0.03
                    Kx = Math.Round(4.52755905511811E-08 * TempU.L, 10)
                    Kz = Math.Round(1.3349737532808398E-08 * TempU.L, 10)
                    Cv = Math.Round(0.72744768 * TempU.L ^ 2, 4)
                    Go = Math.Round(1000.0# * TempU.SectionModulus, TempU.o)
                    g70 = 0.0006
                    ' Branches with PYmodel 6 use an e50 of 0.02 to 0.04, and those with PYmodel 4
                    ' use 0.001 to 0.005. PYmodel 1 branches set kReese instead and leave e50
                    ' untouched.
                    PYmodel = 4
                    e50 = 0.001
                    Bond = Math.Round(10.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 8
                    ' Like case 3, the literals here are in system 2, so the convertor starts from
                    ' 2 and the later check tests against 2.
                    TempU = ModMain.DetermineUnitConvertor(2, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 26.0#
                    FRcv = 26.0#
                    FRpeak = 20.0#
                    SetAsCohesive = True
                    OCR = 5
                    nOCR = 0.7
                    v = 0.25
                    rEur = 7.0#
                    gd = Math.Round(20.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    c = Math.Round(5 * TempU.CohesionCoefficient, TempU.p)
                    Su = Math.Round(150.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(100.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(45000.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(50000 * TempU.SectionModulus, TempU.o)
                    ' With OCR = 5, 5^0.6 ≈ 2.627, so Eoed is about 2.6 times the scaled E (45000
                    ' gives about 118194 with TempU.E = 1).
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    m = 0.8
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 8
                    PIindex = 40.0#
                    LLlimit = 70.0#
                    PLlimit = 30.0#
                    e0 = 0.9
                    Cc = 0.25
                    Cr = 0.03
                    ' 1e-9 survives rounding to 10 places when TempU.L = 1, so the zero fallback
                    ' does not apply to it.
                    Kx = Math.Round(0.000000001 * TempU.L, 10)
                    Kz = Math.Round(0.0000000005 * TempU.L, 10)
                    Cv = Math.Round(0.08639999999999999 * TempU.L ^ 2, 4)
                    g70 = 0.0008
                    PYmodel = 4
                    e50 = 0.001
                    Bond = Math.Round(80.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 2 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 9
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 24
                    FRcv = 24
                    FRpeak = 18
                    SetAsCohesive = True
                    OCR = 1.2
                    nOCR = 0.75
                    v = 0.25
                    rEur = 4.5
                    gd = Math.Round(107.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(600.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(138.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(500.0# * TempU.SectionModulus, TempU.o)
                    m = 1.0#
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 9
                    PIindex = 50
                    LLlimit = 90
                    PLlimit = 35
                    e0 = 1.5
                    Cc = 0.3
                    Cr = 0.04
                    Kx = Math.Round(3.2808398950131233E-09 * TempU.L, 10)
                    Kz = Math.Round(1.6404199475065616E-09 * TempU.L, 10)
                    Cv = Math.Round(0.139536 * TempU.L ^ 2, 4)
                    g70 = 0.0012
                    PYmodel = 6
                    e50 = 0.03
                    Bond = Math.Round(1.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 11
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 27
                    FRcv = 27
                    FRpeak = 22
                    SetAsCohesive = True
                    OCR = 5
                    nOCR = 0.7
                    v = 0.30
                    rEur = 6.0#
                    gd = Math.Round(110.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(2000.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(800.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(2500.0# * TempU.SectionModulus, TempU.o)
                    ' This branch uses OCR^0.5 instead of ^0.6 (codes 5, 13 and 14 do the same).
                    ' 5^0.5 ≈ 2.236, so E = 800 gives about 1788.9 with TempU.E = 1.
                    Eoed = Math.Round(E * OCR ^ 0.5 * TempU.E, TempU.ModulusDigits)
                    m = 0.7
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 11
                    PIindex = 40
                    LLlimit = 70
                    PLlimit = 30
                    e0 = 1.1
                    Cc = 0.22
                    Cr = 0.03
                    Kx = Math.Round(6.561679790026247E-10 * TempU.L, 10)
                    Kz = Math.Round(3.2808398950131236E-10 * TempU.L, 10)
                    Cv = Math.Round(0.18604800000000002 * TempU.L ^ 2, 4)
                    g70 = 0.0007000000000000001
                    PYmodel = 4
                    e50 = 0.001
                    Bond = Math.Round(7.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 12
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 29
                    FRcv = 29
                    FRpeak = 25
                    SetAsCohesive = True
                    OCR = 3
                    nOCR = 0.75
                    v = 0.25
                    rEur = 5.0#
                    gd = Math.Round(115.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(1200.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(600.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(2000.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    m = 0.7
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 12
                    PIindex = 35
                    LLlimit = 60
                    PLlimit = 25
                    e0 = 1.0#
                    Cc = 0.2
                    Cr = 0.03
                    Kx = Math.Round(9.84251968503937E-10 * TempU.L, 10)
                    Kz = Math.Round(4.921259842519685E-10 * TempU.L, 10)
                    Cv = Math.Round(0.1674432 * TempU.L ^ 2, 4)
                    g70 = 0.0008
                    PYmodel = 4
                    e50 = 0.003
                    Bond = Math.Round(2.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 13
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 32.0#
                    FRcv = 32.0#
                    FRpeak = 28.0#
                    ' Although this branch fills c and Su, SetAsCohesive False sends it through
                    ' the drained settings after the Select. SoilType 0 and PYmodel 1 match the
                    ' other non-cohesive branches.
                    SetAsCohesive = False
                    OCR = 5
                    nOCR = 0.7
                    v = 0.30
                    rEur = 6.0#
                    gd = Math.Round(125.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    c = Math.Round(300.0# * TempU.CohesionCoefficient, TempU.p)
                    Su = Math.Round(3000.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(1200.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(3500.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.5 * TempU.E, TempU.ModulusDigits)
                    m = 0.4
                    SoilType = 0
                    Model = 1
                    KnownSoilType = 13
                    PIindex = 25
                    LLlimit = 50
                    PLlimit = 20
                    e0 = 0.8
                    Cc = 0.15
                    Cr = 0.02
                    ' With TempU.L = 1, both 4.92e-11 and 3.28e-11 round to 0 at 10 places, so Kx
                    ' and Kz both end up with the fallback values after the Select.
                    Kx = Math.Round(4.9212598425196857E-11 * TempU.L, 10)
                    Kz = Math.Round(3.2808398950131233E-11 * TempU.L, 10)
                    Cv = Math.Round(0.09302400000000001 * TempU.L ^ 2, 4)
                    g70 = 0.0006
                    PYmodel = 1
                    ' kReese is set only in the PYmodel 1 branches. It is scaled by FrictionFactor
                    ' and rounded with the o digit count.
                    kReese = Math.Round(80.0# * TempU.FrictionFactor, TempU.o)
                    Bond = Math.Round(60.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case 10
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 40
                    FRcv = 40
                    FRpeak = 40
                    SetAsCohesive = False
                    OCR = 1.0#
                    nOCR = 1.0#
                    v = 0.3
                    rEur = 3.0#
                    ' Bond is assigned again at the end of this branch with the same scaled value,
                    ' so the later assignment is the one that remains.
                    Bond = Math.Round(40.0# * TempU.PressureRatio, TempU.n)
                    gd = Math.Round(130.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(135.0# * TempU.Gravity, TempU.k)
                    Su = 0.0#
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(2931.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(5000.0# * TempU.SectionModulus, TempU.o)
                    ' Eoed here is 0.8 times the already scaled E, with no OCR term and no second
                    ' TempU.E factor. E = 2931 with TempU.E = 1 gives 2344.8.
                    Eoed = Math.Round(E * 0.8, TempU.ModulusDigits)
                    m = 0.5
                    SoilType = 0
                    Model = 1
                    KnownSoilType = 10
                    PIindex = 0.0#
                    LLlimit = 0.0#
                    PLlimit = 0.0#
                    e0 = 0.65
                    Cc = 0.0#
                    Cr = 0.0#
                    ' 3.28e-4 is far above the 1e-10 resolution, so the permeabilities of this
                    ' branch keep their scaled values through rounding.
                    Kx = Math.Round(0.00032808398950131233 * TempU.L, 10)
                    Kz = Math.Round(0.00016404199475065617 * TempU.L, 10)
                    Cv = 0.0#
                    g70 = 0.0005
                    PYmodel = 1
                    kReese = Math.Round(50.0# * TempU.FrictionFactor, TempU.o)
                    Bond = Math.Round(40.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 4
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 28
                    FRcv = 28
                    FRpeak = 24
                    SetAsCohesive = True
                    OCR = 1.2
                    nOCR = 0.7
                    v = 0.35
                    rEur = 4.5
                    gd = Math.Round(100.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(110.0# * TempU.Gravity, TempU.k)
                    Su = Math.Round(500.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(300.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(800.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 4
                    PIindex = 40
                    LLlimit = 70
                    PLlimit = 25
                    e0 = 1.5
                    Cc = 0.28
                    Cr = 0.04
                    Kx = Math.Round(3.937007874015748E-10 * TempU.L, 10)
                    ' With TempU.L = 1, 1.9685e-10 rounds to 2e-10 and Kx's 3.937e-10 rounds to
                    ' 4e-10 at 10 places.
                    Kz = Math.Round(1.9685039370078743E-10 * TempU.L, 10)
                    Cv = Math.Round(0.0744192 * TempU.L ^ 2, 4)
                    g70 = 0.001
                    PYmodel = 6
                    e50 = 0.02
                    Bond = Math.Round(2.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 5
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 26
                    FRcv = 26
                    FRpeak = 22
                    SetAsCohesive = True
                    OCR = 4
                    nOCR = 0.65
                    v = 0.3
                    rEur = 5.5
                    gd = Math.Round(100.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(120.0# * TempU.Gravity, TempU.k)
                    Su = Math.Round(2000.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(1000.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(3000.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.5 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 5
                    PIindex = 45
                    LLlimit = 80
                    PLlimit = 30
                    e0 = 1.2
                    Cc = 0.24
                    Cr = 0.035
                    Kx = Math.Round(2.6246719160104987E-10 * TempU.L, 10)
                    ' With TempU.L = 1, 9.84e-11 rounds up to 1e-10, so Kz stays nonzero and the
                    ' fallback does not fire.
                    Kz = Math.Round(9.842519685039371E-11 * TempU.L, 10)
                    Cv = Math.Round(0.11162879999999999 * TempU.L ^ 2, 4)
                    g70 = 0.0008
                    PYmodel = 4
                    e50 = 0.001
                    Bond = Math.Round(7.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 6 ' Lignite Clay
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 30
                    FRcv = 30
                    FRpeak = 28
                    SetAsCohesive = True
                    OCR = 3.5
                    nOCR = 0.7
                    v = 0.3
                    rEur = 5.0#
                    gd = Math.Round(110.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(125.0# * TempU.Gravity, TempU.k)
                    Su = Math.Round(1500.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(800.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(2800.0# * TempU.SectionModulus, TempU.o)
                    ' This branch uses exponent 0.55: 3.5^0.55 ≈ 1.992, so E = 800 gives about
                    ' 1593.4 with TempU.E = 1.
                    Eoed = Math.Round(E * OCR ^ 0.55 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 6
                    PIindex = 35
                    LLlimit = 65
                    PLlimit = 25
                    e0 = 1.0#
                    Cc = 0.18
                    Cr = 0.03
                    Kx = Math.Round(3.2808398950131233E-09 * TempU.L, 10)
                    Kz = Math.Round(1.6404199475065616E-09 * TempU.L, 10)
                    Cv = Math.Round(0.139536 * TempU.L ^ 2, 4)
                    g70 = 0.0009
                    PYmodel = 4
                    e50 = 0.001
                    Bond = Math.Round(6.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 14
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 40.0#
                    FRcv = 40.0#
                    FRpeak = 30.0#
                    SetAsCohesive = False
                    OCR = 3.0#
                    nOCR = 0.7
                    v = 0.3
                    rEur = 6.0#
                    gd = Math.Round(135.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    ' Su is not assigned in this branch, so it keeps whatever value the soil held
                    ' before the call, while c is set.
                    c = Math.Round(500.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(1200.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(3500.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * OCR ^ 0.5 * TempU.E, TempU.ModulusDigits)
                    m = 0.4
                    SoilType = 0
                    Model = 1
                    KnownSoilType = 14
                    PIindex = 25.0#
                    LLlimit = 50.0#
                    PLlimit = 20.0#
                    e0 = 0.8
                    Cc = 0.15
                    Cr = 0.02
                    Kx = Math.Round(4.921259842519685E-07 * TempU.L, 10)
                    Kz = Math.Round(3.2808398950131235E-07 * TempU.L, 10)
                    Cv = Math.Round(0.09302400000000001 * TempU.L ^ 2, 4)
                    g70 = 0.0006
                    PYmodel = 1
                    kReese = Math.Round(80.0# * TempU.FrictionFactor, TempU.o)
                    Bond = Math.Round(60.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 15
                    ' 07/23/13
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 30
                    ' for punching calculations as if cohsioness
                    FRcv = 30
                    FRpeak = 30
                    SetAsCohesive = False
                    OCR = 1.0#
                    nOCR = 1.0#
                    v = 0.3
                    rEur = 3.0#
                    ' Bond is reassigned near the end of this branch, so 40, not 7, is the scaled
                    ' value that remains.
                    Bond = Math.Round(7.0# * TempU.PressureRatio, TempU.n)
                    gd = Math.Round(115.0# * TempU.Gravity, TempU.k)
                    gt = Math.Round(120.0# * TempU.Gravity, TempU.k)
                    Su = 0.0#
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(500.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(1000.0# * TempU.SectionModulus, TempU.o)
                    Eoed = Math.Round(E * 0.8, TempU.ModulusDigits)
                    m = 0.5
                    SoilType = 0
                    Model = 1
                    KnownSoilType = 15
                    PIindex = 0.0#
                    LLlimit = 0.0#
                    PLlimit = 0.0#
                    e0 = 0.8
                    Cc = 0.0#
                    Cr = 0.0#
                    Kx = Math.Round(0.00032808398950131233 * TempU.L, 10)
                    Kz = Math.Round(0.00016404199475065617 * TempU.L, 10)
                    Cv = 0.0#
                    g70 = 0.0005
                    PYmodel = 1
                    kReese = Math.Round(50.0# * TempU.FrictionFactor, TempU.o)
                    Bond = Math.Round(40.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                ' The literals match code 9 except for gd (115), Su (1250) and E (300).
                Case Is = 16
                    ' 10/24/15
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 24
                    FRcv = 24
                    FRpeak = 18
                    SetAsCohesive = True
                    OCR = 1.2
                    nOCR = 0.75
                    v = 0.25
                    rEur = 4.5
                    gd = Math.Round(115.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(1250.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(300.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(500.0# * TempU.SectionModulus, TempU.o)
                    m = 1.0#
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 16
                    PIindex = 50
                    LLlimit = 90
                    PLlimit = 35
                    e0 = 1.5
                    Cc = 0.3
                    Cr = 0.04
                    Kx = Math.Round(3.2808398950131233E-09 * TempU.L, 10)
                    Kz = Math.Round(1.6404199475065616E-09 * TempU.L, 10)
                    Cv = Math.Round(0.139536 * TempU.L ^ 2, 4)
                    g70 = 0.0012
                    PYmodel = 6
                    e50 = 0.03
                    Bond = Math.Round(1.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                ' Codes 17 and 18 differ only in OCR, Su, e0 and Cv; every other literal is
                ' shared.
                Case Is = 17
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 24
                    FRcv = 24
                    FRpeak = 20
                    SetAsCohesive = True
                    OCR = 3.2
                    nOCR = 0.29
                    v = 0.25
                    rEur = 5.8
                    gd = Math.Round(115.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(3500.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(617.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(1800.0# * TempU.SectionModulus, TempU.o)
                    m = 1.0#
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 17
                    PIindex = 38
                    LLlimit = 65
                    PLlimit = 27
                    e0 = 1.0#
                    Cc = 0.75
                    Cr = 0.10
                    ' Kx and Kz here take the literal directly, rounded to 10 places, with no
                    ' TempU.L factor, and Cv is likewise a plain literal.
                    Kx = Math.Round(9.000000000000001E-09, 10)
                    Kz = Math.Round(3.0000000000000004E-09, 10)
                    Cv = 0.05
                    g70 = 0.0012
                    PYmodel = 4
                    e50 = 0.005
                    Bond = Math.Round(1.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                Case Is = 18
                    TempU = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                    ShowMessages = True
                    FR = 24
                    FRcv = 24
                    FRpeak = 20
                    SetAsCohesive = True
                    OCR = 2.8
                    nOCR = 0.29
                    v = 0.25
                    rEur = 5.8
                    gd = Math.Round(115.0# * TempU.Gravity, TempU.k)
                    gt = gd
                    Su = Math.Round(2500.0# * TempU.CohesionCoefficient, TempU.p)
                    Pref = Math.Round(2.0# * TempU.SectionModulus, TempU.o)
                    E = Math.Round(617.0# * TempU.E, TempU.ModulusDigits)
                    Go = Math.Round(1800.0# * TempU.SectionModulus, TempU.o)
                    m = 1.0#
                    Eoed = Math.Round(E * OCR ^ 0.6 * TempU.E, TempU.ModulusDigits)
                    SoilType = 1
                    Model = 1
                    KnownSoilType = 18
                    PIindex = 38
                    LLlimit = 65
                    PLlimit = 27
                    e0 = 1.1
                    Cc = 0.75
                    Cr = 0.1
                    Kx = Math.Round(9.000000000000001E-09, 10)
                    Kz = Math.Round(3.0000000000000004E-09, 10)
                    Cv = 0.1
                    g70 = 0.0012
                    PYmodel = 4
                    e50 = 0.005
                    Bond = Math.Round(1.0# * TempU.PressureRatio, TempU.n)
                    If MyI.UnitSystem <> 1 Then Call MODsoils.ModifyUnits_Soil(Me, TempU, True)
                ' Covers every code from 19 up to and including ASTMcode_SM. Instead of literals,
                ' the soil is rebuilt from a code string that DingoImporter derives from the
                ' known-soil number.
                Case 19 To ASTMcode_SM
                    ' import from DINGO code
                    Dim DCode As String = DingoImporter.GetMainCodeFromKnownSoil(MyKnownSoilType)
                    ' The soil's current Description is passed to CreateSoilFromCode along with
                    ' the code string.
                    Dim DName As String = Me.Description
                    Dim dSoil As Soil
                    dSoil = DingoImporter.CreateSoilFromCode(Nothing, DCode, Nothing, 3, DName, "")

                    ' The imported soil is treated as holding system 2 values. When the project
                    ' uses another system, it is converted from 2 before copying, and its Name is
                    ' then set to the code string.
                    If MyI.UnitSystem <> 2 Then
                        TempU = ModMain.DetermineUnitConvertor(2, MyI.UnitSystem)
                        Call MODsoils.ModifyUnits_Soil(dSoil, TempU, True)
                        dSoil.Name = DCode
                    End If
                    ' Copying happens only for a non-Nothing soil. KnownSoilType is set on dSoil
                    ' before Copy runs, so the requested code, not whatever the importer assigned,
                    ' is on the soil passed along. ShowMessages stays False here, so the drainage
                    ' block below is skipped.
                    If dSoil Is Nothing = False Then
                        dSoil.KnownSoilType = MyKnownSoilType
                        dSoil.Copy(Me, False)
                    End If
            End Select

            ' These run for every code, matched or not, after the branch. They catch
            ' permeabilities that a branch left at zero or that rounding to 10 places reduced to
            ' zero, as traced for code 2.
            If Kx = 0.0# Then Kx = 0.0000001
            If Kz = 0.0# Then Kz = 0.00000001
            ' No branch here assigns Eu, so a soil whose Eu is still zero takes the final E, and a
            ' nonzero Eu from before the call is kept.
            If Eu = 0.0# Then Eu = E
            ' True only when one of codes 1 to 18 ran, so unmatched codes and imported soils keep
            ' their existing drainage settings.
            If ShowMessages Then
                ' The cohesive path marks the soil undrained with UnDrainedType 0 and uses Coefh 0
                ' / Coefv 1. The drained path uses the reverse pair and leaves UnDrainedType
                ' unchanged.
                If SetAsCohesive Then
                    IsUndrained = True
                    IsDrained = False
                    UnDrainedType = 0
                    Coefh = 0.0#
                    Coefv = 1.0#
                    ' Both paths call ResetSoilsToRankine only after the drainage flags and
                    ' coefficients are written, so it receives the soil in its final drainage
                    ' state.
                    Call MODsoils.ResetSoilsToRankine(Me)
                Else
                    IsUndrained = False
                    IsDrained = True
                    Coefh = 1.0#
                    Coefv = 0.0#
                    Call MODsoils.ResetSoilsToRankine(Me)
                End If
            End If
        End Sub

    End Class
End Module
