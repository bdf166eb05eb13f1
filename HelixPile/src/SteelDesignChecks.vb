Imports System.Math

Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker
        Public Const None As Integer = 0

        ''' <summary>
        ''' Packs Mu, Pu and the two shear values into a new BeamLoad: Mu becomes MomentX,
        ''' AuxVar_Kny ShearX and AuxVar_Kvy ShearY. It then runs the full single-beam check. The
        ''' return value is CheckSec.SlendernessRatio as that check leaves it, which on a converted
        ''' run is already scaled back to the caller's units. The fy argument is the report builder,
        ''' not a stress.
        ''' </summary>
        Public Function Mall_SteelBeam(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef Code As SteelCodes.SteelCode, ByRef CheckSec As SteelBeamXml.BeamCheckData, Pu As Double, DesignType As Integer, ByVal Mu As Double, ByVal Mv As Double, ByRef TryAgain As Boolean, ByRef NoOfSlenderElements As Integer, ByRef fy As FormulaFormatting.FractionBuilder, ByRef AuxVar_Kny As Double, ByRef inputs As ProjectInfoHelper.ProjectInfo2, Optional ByRef AuxVar_Kvy As Double = 0, Optional PileSection As SheetPileTools.SheetPileSection = Nothing) As Double
            Dim BeamLoad As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad
            BeamLoad.MomentX = Mu
            BeamLoad.AxialForce = Pu
            BeamLoad.ShearX = AuxVar_Kny
            BeamLoad.ShearY = AuxVar_Kvy
            Dim CodeText As String
            Analyze_SteelBeamComb(steelsec, BeamLoad, CheckSec, CodeText, Code, DesignType, NoOfSlenderElements, TryAgain, fy, inputs, PileSection)
            Return CheckSec.SlendernessRatio
        End Function

        Public Function MxALL_ASD(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef Code As SteelCodes.SteelCode, ByRef CheckSec As SteelBeamXml.BeamCheckData, ByVal Pu As Double) As Double
            Dim Mx As Double

            Dim AllowableMx As Double = 0
            ' rc divides Pu by CheckSec.Pa, so Pa must be nonzero. rc then chooses between the
            ' plain reduction and the amplified one.
            Dim rc = Pu / CheckSec.Pa

            Dim fra = Abs(Pu / steelsec.A)

            ' A StressCheck of 1 or more leaves no capacity and returns 0. Otherwise the remaining
            ' share is (1 - StressCheck) × MomentDemand × Sxx / 100, so StressCheck 0.6,
            ' MomentDemand 20 and Sxx 50 give 4.
            If CheckSec.StressCheck < 1 Then
                If rc <= BinaryResources.GetDouble(286) Then
                    Mx = (1 - CheckSec.StressCheck) * CheckSec.MomentDemand * steelsec.Sxx / 100
                    AllowableMx = Mx
                Else
                    ' Above the threshold from BinaryResources.GetDouble(286), the share is
                    ' multiplied by (1 - fra / Fex) and divided by FlexuralCapacity. The smaller
                    ' of that and the term limited by 1.67 × Fy × A then governs. Fex grows with E
                    ' and falls with the square of Kx·Lx·100/rX, so rX must be nonzero.
                    Dim Fex As Double = BinaryResources.GetDouble(933) * steelsec.E / (23 * (CheckSec.Kx * CheckSec.Lx * 100 / steelsec.rX) ^ 2)
                    Mx = (1 - CheckSec.StressCheck) * CheckSec.MomentDemand * steelsec.Sxx / 100 * (1 - fra / Fex) / CheckSec.FlexuralCapacity
                    AllowableMx = Min((1 - fra / (1.67 * steelsec.Fy * steelsec.A)) * CheckSec.MomentDemand * steelsec.Sxx / 100, Mx)
                End If

            Else
                AllowableMx = 0

            End If

            ' Any negative result from either formula is clamped to 0 before it is returned.
            AllowableMx = Max(AllowableMx, 0)
            Return AllowableMx
        End Function
        ''' <summary>
        ''' Returns the moment left once StressCheck is used up, scaled from
        ''' CheckSec.SlendernessRatio. For StressCheck of at most 1, non-negative Pu and the axial
        ''' test met, the share is multiplied by 1.35 / 0.9 = 1.5. StressCheck 0.2 and
        ''' SlendernessRatio 100 give 120, or 80 without the factor.
        ''' </summary>
        Public Function LrfdTwoStress(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef CheckSec As SteelBeamXml.BeamCheckData, Code As SteelCodes.SteelCode, ByRef CodeString As String, ByVal Pu As Double) As Double
            Dim Mx As Double

            Dim AllowableMx As Double = 0

            If CheckSec.StressCheck <= 1 Then
                If Pu >= 0 Then
                    ' The test compares Pu / Pa with 0.1 × Pa. For example, Pu = 50 and Pa = 20
                    ' give 2.5 against 2, which takes the factored branch.
                    If Pu / CheckSec.Pa >= 0.1 * CheckSec.Pa Then
                        Mx = (1 - CheckSec.StressCheck) * 1.35 * CheckSec.SlendernessRatio / 0.9
                    Else
                        Mx = (1 - CheckSec.StressCheck) * CheckSec.SlendernessRatio

                    End If
                    AllowableMx = Mx
                Else
                    ' Negative Pu never takes the 1.5 factor and keeps the plain share.
                    AllowableMx = (1 - CheckSec.StressCheck) * CheckSec.SlendernessRatio
                End If
            Else
                AllowableMx = 0
            End If

            AllowableMx = Max(AllowableMx, 0)
            Return AllowableMx
        End Function
        ''' <summary>
        ''' Uses the same arithmetic, branch order and clamp as LrfdTwoStress, so both return equal
        ''' values for the same CheckSec and Pu.
        ''' </summary>
        Public Function LrfdThreeStress(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef CheckSec As SteelBeamXml.BeamCheckData, Code As SteelCodes.SteelCode, ByRef CodeString As String, ByVal Pu As Double) As Double
            Dim Mx As Double

            Dim AllowableMx As Double = 0

            If CheckSec.StressCheck <= 1 Then
                If Pu >= 0 Then
                    If Pu / CheckSec.Pa >= 0.1 * CheckSec.Pa Then
                        Mx = (1 - CheckSec.StressCheck) * 1.35 * CheckSec.SlendernessRatio / 0.9
                    Else
                        Mx = (1 - CheckSec.StressCheck) * CheckSec.SlendernessRatio

                    End If
                    AllowableMx = Mx
                Else
                    AllowableMx = (1 - CheckSec.StressCheck) * CheckSec.SlendernessRatio
                End If

            Else
                AllowableMx = 0

            End If

            AllowableMx = Max(AllowableMx, 0)
            Return AllowableMx
        End Function
        ''' <summary>
        ''' Always applies the amplified form from MxALL_ASD's second branch, with
        ''' BinaryResources.GetDouble(934) in place of 1.67 in the yield-limited term. Pu enters
        ''' only as the absolute stress fra, so tension and compression reduce the moment alike.
        ''' </summary>
        Public Function Mall_AASHTO_ALL(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef CheckSec As SteelBeamXml.BeamCheckData, Code As SteelCodes.SteelCode, ByRef CodeString As String, ByVal Pu As Double) As Double
            Dim Mx As Double

            Dim AllowableMx As Double = 0

            Dim fra = Abs(Pu / steelsec.A)

            If CheckSec.StressCheck < 1 Then
                Dim Fex As Double = BinaryResources.GetDouble(933) * steelsec.E / (23 * (CheckSec.Kx * CheckSec.Lx * 100 / steelsec.rX) ^ 2)
                Mx = (1 - CheckSec.StressCheck) * CheckSec.MomentDemand * steelsec.Sxx / 100 * (1 - fra / Fex) / CheckSec.FlexuralCapacity
                AllowableMx = Min((1 - fra / (BinaryResources.GetDouble(934) * steelsec.Fy * steelsec.A)) * CheckSec.MomentDemand * steelsec.Sxx / 100, Mx)


            Else
                AllowableMx = 0

            End If

            AllowableMx = Max(AllowableMx, 0)
            Return AllowableMx
        End Function

        ''' <summary>
        ''' Runs one design-code check on one beam, then the shared shear check. When DesignType is
        ''' 2 or more and the code name is in the lists below, the section, load and check data are
        ''' first converted to the units of MaterialTable row 0, and the results are scaled back at
        ''' the end. Otherwise everything runs in the caller's units. Results land in CheckSec,
        ''' CodeString and the fy report.
        ''' </summary>
        Public Sub Analyze_SteelBeamComb(ByRef steelsec As SteelBeamXml.SteelBeamSection, ByRef BeamLoad As BeamLoadFunctions.BeamLoad, ByRef CheckSec As SteelBeamXml.BeamCheckData, ByRef CodeString As String, ByRef Code As SteelCodes.SteelCode, ByRef DesignType As Integer, ByRef NoOfSlenderElements As Integer, ByRef TryAgain As Boolean, ByRef fy As FormulaFormatting.FractionBuilder, ByRef inputs As ProjectInfoHelper.ProjectInfo2, Optional PileSection As SheetPileTools.SheetPileSection = Nothing)
            Dim SteelSecCopy As SteelBeamXml.SteelBeamSection = New SteelBeamXml.SteelBeamSection 'Saves the checked section values before converting them into the new units
            Dim BeamLoadCopy As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad
            Dim CheckSec_timi As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData
            Dim ModifyUnits As Boolean = False
            Dim Cstring As String

            ' Names are compared in upper case. A code with UsesAlternate gets an empty name,
            ' matches no case and never converts units.
            Dim CodeName As String = Code.Name.ToUpper
            If Code.UsesAlternate Then CodeName = ""

            Select Case CodeName
                Case "ASD 89", "LRFD 2ND", "LRFD 3RD".ToUpper, "AISC_360_05".ToUpper, "AS 4100".ToUpper, "HK 2005".ToUpper, "BS 5950-2000".ToUpper, "EN 1993-1-1-2005".ToUpper, "AASHTO_ALL_2001"
                    ModifyUnits = True
                Case "EC3-2005 EPPO", "AISC_360_10", "AISC_360_16", "AISC_360_22", "LRFD 13Th", "CYS BS 5975", "TBDY 2018", "CM 161-93"
                    ModifyUnits = True
            End Select

            fy.Formulas.Add("Analysing Beam: " & Code.Name & vbTab)
            fy.Formulas.Add("Cross-Section Class: " & steelsec.DES & vbTab)
            ' These report lines are written before any conversion, so they show the caller's
            ' units. The later InsertBeamDataToCalcs call repeats the section data in converted
            ' units.
            InsertLoadsAndDimensions(CheckSec, BeamLoad, fy, inputs, SteelBeamXml.IsReady)
            SteelBeamXml.InsertBeamDataToCalcs(fy, steelsec, inputs, SteelBeamXml.IsReady)
            Dim CalcInputs As ProjectInfoHelper.ProjectInfo2 = inputs

            If DesignType >= 2 And ModifyUnits Then
                Cstring = "Initial Units: pksi, ksi, and in<br>"
                fy.Add_SimpleText(Cstring)
                ' This text is added after it has gone to the report, so the " Check:" part
                ' reaches only CodeString, through the prefix step after the code check.
                Cstring &= " Check: " & vbNewLine & vbNewLine
                ' The saved section and load are put back over steelsec and BeamLoad at the end,
                ' and this CopyBeamCheck call with True pairs with the call with False there. The
                ' converter runs from row DesignType - 1 to row 0, so DesignType must stay within
                ' the table size.
                SteelSecCopy = steelsec
                BeamLoadCopy = BeamLoad
                SteelBeamXml.CopyBeamCheck(CheckSec, CheckSec_timi, True)
                Dim Check_Conv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(DesignType - 1), UnitConversions.MaterialTable(0))
                SteelBeamXml.ModifyUnits_SteelBeam(steelsec, Check_Conv, True)
                SteelBeamXml.ModifyUnits_BeamLoad(BeamLoad, Check_Conv, True)
                SteelBeamXml.ModifyUnits_BeamCheck(CheckSec, Check_Conv, True)

                ' CalcInputs goes through ResetProjectInfo with 1. It is then used for the
                ' converted section data and by every code check below.
                ProjectInfoHelper.ResetProjectInfo(CalcInputs, 1)
                SteelBeamXml.InsertBeamDataToCalcs(fy, steelsec, CalcInputs, SteelBeamXml.IsReady)
            End If

            If CheckSec.IsSwayFrame = True Then
                ' For sway frames, DL_Moments works from W × sx and stores the two moments
                ' reported as Mdl and Mll in BeamLoad.Offset and BeamLoad.Spacing. sx is
                ' inputs.Radius in the caller's units, or BinaryResources.GetDouble(240) once
                ' units are converted. Non-sway frames set both fields to zero.
                Dim sx As Double = inputs.Radius
                If ModifyUnits = True Then sx = BinaryResources.GetDouble(240)
                SteelBeamXml.DL_Moments(CheckSec, steelsec.W * sx, BeamLoad.Offset, BeamLoad.Spacing)
            Else
                BeamLoad.Offset = 0
                BeamLoad.Spacing = 0
            End If

            If CheckSec.IsSwayFrame = True Then
                Dim LoadMoments As String = "Mdl = " & Round(BeamLoad.Offset, CalcInputs.Flags) & CalcInputs.Packaging & vbTab & "Mll = " & Round(BeamLoad.Spacing, CalcInputs.Style) & CalcInputs.Packaging
                fy.Formulas.Add("Moments from Loads: " & LoadMoments & vbTab)
            End If

            ' Both moments are kept here because BeamLoad is replaced by the saved copy at the
            ' end. They are then scaled by the moment factor and written back onto it.
            Dim TempBeamLoad_pgk As Double = BeamLoad.Offset
            Dim TempBeamLoad_b As Double = BeamLoad.Spacing

            ' A Type 2 section with no T gets D - 2 × tf, so D = 300 and tf = 12 give 276.
            If steelsec.Type = 2 AndAlso steelsec.T = 0 Then
                steelsec.T = steelsec.D - 2 * steelsec.tf
            End If

            ' V_design stays True unless the chosen branch sets it False, and only False skips the
            ' generic shear capacity below. A Code.Index that matches no case runs no code check
            ' but still runs the shear block.
            Dim V_design As Boolean = True
            Select Case Code.Index
                Case 36, 37
                    AISC_360_22_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy, CalcInputs)
                Case 29, 30
                    AISC_360_16_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy, CalcInputs)
                Case 5, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23
                    EC7_Analyze(steelsec, CheckSec, BeamLoad, CalcInputs, Code, fy, CodeString, PileSection)
                    V_design = False
                Case 0
                    ASD_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy.Formulas, CalcInputs)
                Case 1
                    LRFD_2_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString)
                Case 2

                    LRFD_3_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString)

                Case 3
                    AASHTO_ALL_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy.Formulas)
                Case 4

                    AASHTO_2000_LRFD_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString)
                Case 6
                    LRFD_13_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy.Formulas, CalcInputs)
                Case 24, 25
                    AISC_360_10_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy.Formulas, CalcInputs)
                Case 26
                    BS5950_Analyze(steelsec, CheckSec, BeamLoad, CalcInputs, Code, fy, CodeString, steelsec.IsWelded, steelsec.IsColdFormed)
                Case 27
                    AS4100_Analyze(steelsec, Code, BeamLoad, CheckSec, CalcInputs, fy, CodeString)
                    V_design = True
                Case 32 'HK 2021
                    HK2021_Analyze(steelsec, CheckSec, BeamLoad, CalcInputs, Code, fy, CodeString, steelsec.IsWelded, steelsec.IsColdFormed)
                Case 31
                    AASHTO_9TH_LRFD_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy, CalcInputs)
                    V_design = False
                Case 33 'CSA S16-19
                    CSA_S16_19_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy, CalcInputs)
                    V_design = True
                Case 34 'IS 800-2007
                    IS800_2007_Analyze(steelsec, CheckSec, BeamLoad, CalcInputs, Code, fy, CodeString)
                    V_design = False
                Case 35 'AREMA 2021,2020 ALLOWABLE STRESS DESIGN (ASD)
                    AREMA_2021_ALLOWABLE_BeamCheck(steelsec, Code, BeamLoad, CheckSec, CodeString, fy, CalcInputs)
                    V_design = True
            End Select


            ' An unset Cstring compares equal to "" in Visual Basic, so the prefix is added only
            ' on a converted run.
            If Cstring <> "" Then CodeString = Cstring & CodeString

            ''''''''''''''''''''Shear Stress Capacity and Check''''''''''''''''''''''''''
            If V_design Then
                ' Each shape gives two capacities, each equal to area × Code.Strength × Fy ×
                ' CalcInputs.Ratio, stored in Utilization and Deflection. For Type 0 the first
                ' area is the web, tw × (D - 2tf), and the second is both flanges, 2tf × bf; tw =
                ' 10, D = 400 and tf = 15 give a web area of 3700. Types 1 and 5 use 1.333 × 0.85
                ' × tP times the clear or full depth for both. A Type that matches none of these
                ' keeps the values the code check left.
                If steelsec.Type = 0 Then 'FOR I Section
                    CheckSec.Utilization = steelsec.tw * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = 2 * steelsec.tf * steelsec.bf * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                End If
                If steelsec.Type = 2 Then
                    CheckSec.Utilization = 2 * steelsec.tP * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = 2 * steelsec.tP * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                End If
                If steelsec.Type = BinaryResources.GetInt(21) Then
                    CheckSec.Utilization = 2 * steelsec.tw * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = 2 * steelsec.tf * steelsec.bf * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                End If
                If steelsec.Type = 3 Then
                    CheckSec.Utilization = steelsec.tw * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = 2 * steelsec.tf * steelsec.bf * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                End If
                If steelsec.Type = 1 Then
                    CheckSec.Utilization = 1.333 * steelsec.tP * 0.85 * (steelsec.D - 2 * steelsec.tf) * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = CheckSec.Utilization
                End If
                If steelsec.Type = 5 Then
                    CheckSec.Utilization = 1.333 * steelsec.tP * 0.85 * steelsec.D * Code.Strength * steelsec.Fy * CalcInputs.Ratio
                    CheckSec.Deflection = CheckSec.Utilization
                End If
            End If


            Dim VySaver As Double = 0
            Dim VxSaver As Double = 0
            ' A zero capacity skips its ratio, which then counts as 0. StressCheckV is the larger
            ' ratio, so ShearX 50 over 200 and ShearY 10 over 100 give 0.25.
            If CheckSec.Utilization <> 0 Then VySaver = System.Math.Abs(BeamLoad.ShearX) / CheckSec.Utilization
            If CheckSec.Deflection <> 0 Then VxSaver = System.Math.Abs(BeamLoad.ShearY) / CheckSec.Deflection
            CheckSec.StressCheckV = System.Math.Max(VxSaver, VySaver)


            'Return back the beamCheck Outputs in "m" units to Initial section and Beamcheck Units
            If DesignType >= 2 And ModifyUnits Then
                ' Restores the saved section and load, then scales results from row 0 back to row
                ' DesignType - 1. Moments use Moment, lengths use L, and Pa, Utilization and
                ' Deflection use PoissonRatio. The three demands use DensityFactor. Fields not
                ' listed, such as StressCheck and StressCheckV, keep their values. The last
                ' CopyBeamCheck, with False, closes the pairing opened before the check.
                steelsec = SteelSecCopy
                BeamLoad = BeamLoadCopy
                Dim Check_Conv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(DesignType - 1))
                If CheckSec.IsSwayFrame = True Then
                    If DesignType >= 2 Then
                        TempBeamLoad_pgk *= Check_Conv.Moment
                        TempBeamLoad_b *= Check_Conv.Moment
                    End If
                    BeamLoad.Offset = TempBeamLoad_pgk
                    BeamLoad.Spacing = TempBeamLoad_b
                End If
                CheckSec.SlendernessRatio *= Check_Conv.Moment
                CheckSec.TorsionalDemand *= Check_Conv.Moment
                CheckSec.Lb *= Check_Conv.L
                CheckSec.Lx *= Check_Conv.L
                CheckSec.Ly *= Check_Conv.L
                CheckSec.Pa *= Check_Conv.PoissonRatio
                CheckSec.ShearDemand *= Check_Conv.DensityFactor
                CheckSec.MomentDemand *= Check_Conv.DensityFactor
                CheckSec.AxialDemand *= Check_Conv.DensityFactor
                CheckSec.Utilization *= Check_Conv.PoissonRatio
                CheckSec.Deflection *= Check_Conv.PoissonRatio
                SteelBeamXml.CopyBeamCheck(CheckSec, CheckSec_timi, False)

            End If
        End Sub
        ''' <summary>
        ''' Checks each beam independently, from index 0 to steelsec's upper bound. BeamLoad,
        ''' CheckSec, NoOfSlenderElements and OutputFields must be long enough for those indices.
        ''' FailedSections, CodeString and fy are re-dimensioned to that length, which clears their
        ''' earlier contents.
        ''' </summary>
        Public Sub Analyze_SteelBeamsMultiple(ByRef steelsec() As SteelBeamXml.SteelBeamSection, ByRef BeamLoad() As BeamLoadFunctions.BeamLoad, ByRef CheckSec() As SteelBeamXml.BeamCheckData, ByRef CodeString() As String, ByRef Code As SteelCodes.SteelCode, ByRef DesignType As Integer, ByRef NoOfSlenderElements() As Integer, ByRef TryAgain As Boolean, ByRef FailedSections() As Boolean _
                                     , ByRef fy() As FormulaFormatting.FractionBuilder, ByRef OutputFields() As MaterialRoutines.Material, ByRef inputs As ProjectInfoHelper.ProjectInfo2)
            'analyze All Input beams
            If steelsec Is Nothing Then
                Exit Sub
            Else
                Dim beam_n As Integer
                Dim LastBeam As Integer = steelsec.GetUpperBound(0)

                ReDim FailedSections(LastBeam)
                ReDim CodeString(LastBeam)
                ReDim FailedSections(LastBeam)
                ReDim fy(LastBeam)

                For beam_n = 0 To LastBeam

                    Try
                        ' Each beam takes Fy from Stresses(0) and E from ElasticModulus of the
                        ' OutputFields entry at index NoOfSlenderElements(beam_n). An Sxx of zero
                        ' or less, or any exception in the check, sets FailedSections to False and
                        ' the loop moves on. A completed check sets True.
                        If steelsec(beam_n).Sxx <= 0 Then Throw New System.Exception
                        fy(beam_n) = New FormulaFormatting.FractionBuilder
                        steelsec(beam_n).Fy = OutputFields(NoOfSlenderElements(beam_n)).Stresses(0)
                        steelsec(beam_n).E = OutputFields(NoOfSlenderElements(beam_n)).ElasticModulus
                        Analyze_SteelBeamComb(steelsec(beam_n), BeamLoad(beam_n), CheckSec(beam_n), CodeString(beam_n), Code, DesignType, NoOfSlenderElements(beam_n), TryAgain, fy(beam_n), inputs)
                        FailedSections(beam_n) = True

                    Catch ex As Exception
                        FailedSections(beam_n) = False

                    End Try
                Next beam_n
            End If
        End Sub


    End Class

End Module
