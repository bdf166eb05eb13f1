' Supplies reinforcing-bar catalogues and reinforced-concrete section checks from one shared
' module. The SetUp routines fill a Rebar array one family at a time (US bars, metric bars, wires,
' Chinese bars, and optionally threaded bars). Each family is appended after the array's current
' upper bound, and inch values are scaled into the active unit system. The lookup, combo-box, text
' and XML routines then read or persist that array. Most capacity routines for rectangular and
' circular sections copy the ConcreteSection, convert the copy to the UnitConvert(0) system,
' compute there with psi/ksi formulas and convert the answer back. The Redesign_WallSlab routines
' run many bar-size and spacing candidates through those capacity routines, keep the lightest
' layout that passes and can thicken the section, while the Draw routines render sections and
' their bars on a Graphics surface.
Imports System.Math
Imports System.Xml
Imports HelixPile.MOD_ConcreteSections
Imports HelixPile.MOD_GRPD_Design_Codes
Imports HelixPile.MOD_GFRP_Material

Module MOD_Concrete
    ' ConcreteSection.Type codes as the section describes its shape (ReturnDescribeShape: 0
    ' rectangle, 1 T beam, 4 circle, 7 and 8 the circular columns with bars); the flanged shapes
    ' take the codes of the reinforcement layout (2 C/U, 3 I), the L shape the next free one.
    Private Enum ConcType
        ''' <summary>
        ''' These values are compared against ConcreteSection.Type. W_Slab treats T_Beam, UP_IBeam,
        ''' IMinus_beam and LCurvedI alike as flanged and Simple as a plain rectangle. The redesign
        ''' routines run capacity checks only for Simple (wall and slab versions) or CircCol
        ''' (circular version).
        ''' </summary>
        Simple = 0
        T_Beam = 1
        UP_IBeam = 2
        IMinus_beam = 3
        CircCol = 4
        LCurvedI = 5
        CircBarCol = 7
        CircBarColSpecial = 8
    End Enum
    'SECTION: TYPE DEFINITIONS
    'SECTION: VARIABLE DEFINITIONS
    'SECTION: GLOBAL FUNCTIONS
    'SECTION: FUNCTION DEFINITIONS
    Public Sub Reset_ConcreteCheckResults(ByRef C As ConcreteCheckResults)
        ' Every listed result field goes to zero, so a later ConcreteCheck_PassMaxChecksToC1 merge
        ' into C starts from a clean baseline instead of carrying over maxima from an earlier
        ' check.
        With C
            .StressCheck = 0.0
            .StressCheckM = 0
            .StressCheckV = 0
            .Moment = 0.0
            .Shear = 0.0
            .Axial = 0.0
            .Pcap = 0.0
            .Eccentricity = 0
            .SlendernessRatio = 0
            .Deflection = 0
            .Stiffness = 0
            .Inertia = 0
            .Radius = 0
        End With
    End Sub
    ''' <summary>
    ''' Merges C2 into C1 field by field with a signed Max, so a larger negative value never
    ''' replaces a smaller positive one. For example, C1.Moment = 5 and C2.Moment = -8 leaves
    ''' C1.Moment at 5. Pcap, Eccentricity, Deflection and the other fields of C1 are left
    ''' untouched.
    ''' </summary>
    Public Sub ConcreteCheck_PassMaxChecksToC1(ByRef C1 As ConcreteCheckResults, ByRef C2 As ConcreteCheckResults)
        C1.StressCheck = Math.Max(C1.StressCheck, C2.StressCheck)
        C1.StressCheckM = Math.Max(C1.StressCheckM, C2.StressCheckM)
        C1.StressCheckV = Math.Max(C1.StressCheckV, C2.StressCheckV)
        C1.Moment = Math.Max(C1.Moment, C2.Moment)
        C1.Shear = Math.Max(C1.Shear, C2.Shear)
        C1.Axial = Math.Max(C1.Axial, C2.Axial)
    End Sub

#Region "Rebar Sizes/Materials"
#Region "USCS Rebar"

    'REBAR DATE BASE
    Public Rebars() As Rebar

    ''' <summary>
    ''' Convenience overload that takes the unit system from the project info and otherwise behaves
    ''' exactly like the integer overload.
    ''' </summary>
    Public Sub SetUpAllDefaultRebars(ByRef R() As Rebar, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        SetUpAllDefaultRebars(R, MyI.UnitSystem)
    End Sub
    ''' <summary>
    ''' The call order fixes where each family sits in R, because every appender starts at R's
    ''' current upper bound. US bars end at index 14, the 19 metric bars follow, then the 11 wires,
    ''' then the 17 Chinese bars. Threaded bars are not part of this chain. The strand defaults and
    ''' the rebar unit entries are also reset here for the same unit system.
    ''' </summary>
    Public Sub SetUpAllDefaultRebars(ByRef R() As Rebar, ByRef MyU As Integer)
        Dim SS As New MOD_Strands.SteelStrand
        Call SetUpUSrebars(R, MyU)
        Call SetUpMETRICrebars(R, MyU)
        Call SetUpUsWires(R, MyU)
        Call SetUpChineseRebars(R, MyU)
        ' SS is a throwaway instance used only to call SetDefaultStrands on the shared
        ' MOD_Strands.SteelStrands array.
        Call SS.SetDefaultStrands(MOD_Strands.SteelStrands, MyU)
        Call RebarUnits.UnitEntry.SetDefault(MyU)
    End Sub
    Public Sub SetUpUSrebars(ByRef R() As Rebar, ByRef MyU As Integer)
        Dim i As Integer

        ' ReDim Preserve to 15 entries truncates any longer array. Calling the set-up chain again
        ' therefore rebuilds the catalogue instead of growing it.
        ReDim Preserve R(14)
        R(0).Name = "#3"
        R(1).Name = "#4"
        R(2).Name = "#5"
        R(3).Name = "#6"
        R(4).Name = "#7"
        R(5).Name = "#8"
        R(6).Name = "#9"
        R(7).Name = "#10"
        R(8).Name = "#11"
        R(9).Name = "#14"
        R(10).Name = "#18"
        R(11).Name = "#20"
        R(12).Name = "#24"
        R(13).Name = "#28"
        R(14).Name = "#32"

        ' Areas are in square inches and the diameters below are in inches. Both are converted to
        ' the active unit system by the loop at the end.
        R(0).SteelArea = 0.11
        R(1).SteelArea = 0.2
        R(2).SteelArea = 0.31
        R(3).SteelArea = 0.44
        R(4).SteelArea = 0.6
        R(5).SteelArea = 0.79
        R(6).SteelArea = 1.0
        R(7).SteelArea = 1.27
        R(8).SteelArea = 1.56
        R(9).SteelArea = 2.25
        R(10).SteelArea = 4.0
        R(11).SteelArea = 4.91
        R(12).SteelArea = 6.82
        R(13).SteelArea = 9.61
        R(14).SteelArea = 12.56

        R(0).Diameter = 0.375
        R(1).Diameter = 0.5
        R(2).Diameter = 0.625
        R(3).Diameter = 0.75
        R(4).Diameter = 0.875
        R(5).Diameter = 1.0
        R(6).Diameter = 1.128
        R(7).Diameter = 1.27
        R(8).Diameter = 1.41
        R(9).Diameter = 1.693
        R(10).Diameter = 2.257
        R(11).Diameter = 2.5
        R(12).Diameter = 3.0
        R(13).Diameter = 3.5
        R(14).Diameter = 4.0

        ' Length scales by the ratio of the base and active Dx factors, and area by that ratio
        ' squared. With MyU = 1 both ratios are 1, so #8 stays at 1.0 in and 0.79 in².
        For i = 0 To R.GetUpperBound(0)
            R(i).Diameter *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx)
            R(i).SteelArea *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx) ^ 2
            ' Standard 1 marks the US family for the combo-box filters. IsTension False separates
            ' these bars from the wire family, which the filters pick out with IsTension True.
            R(i).Standard = 1
            R(i).IsTension = False
        Next i

    End Sub

#End Region
#Region "Metric Rebars"
    ''' <summary>
    ''' Appends 19 bars after the current last entry: φ6 to φ24 in 2 mm steps (10 bars), φ25, then
    ''' φ26 to φ40 in 2 mm steps (8 bars). Diameters are derived from millimetres and areas from the
    ''' rounded-before-area diameter.
    ''' </summary>
    Public Sub SetUpMETRICrebars(ByRef R() As Rebar, MyU As Integer)
        Dim DefU As Integer
        Dim DefRoundD As Integer
        ' Unit system 6 keeps six decimals for area and diameter; every other system keeps three.
        If MyU = 6 Then
            DefU = 6
            DefRoundD = 6
        Else
            DefU = 3
            DefRoundD = 3
        End If
        Dim n As Integer
        Dim i As Integer
        Dim DD As Double
        'Values for R(1) are in mm Values for R(usc-Metric) are in inches, I store mm into Database :(
        Dim NewCus As Integer = 19
        Dim NewUS As Integer = R.GetUpperBound(0)
        ' Grows R by exactly NewCus slots. The two loops and the single φ25 entry below must fill
        ' NewUS + 1 through NewUS + 19 with no gaps.
        ReDim Preserve R(NewUS + NewCus)

        'number rebars added @ beginning (19)
        For i = 0 To 9
            n = NewUS + i + 1
            ' DD runs 6, 8, …, 24 mm for i = 0 to 9. The name is GREEK_PHI followed by that whole
            ' number, e.g. "φ16".
            DD = 6 + i * 2
            R(n).Name = GREEK_PHI & Math.Round(DD, 0)
            ' In unit system 1 millimetres become inches directly. Otherwise DD/10 is scaled by
            ' the ratio of UnitConvert(1).Dx to the active system's Dx. For φ16 in system 1 this
            ' gives 16/25.4 = 0.62992 in.
            If MyU = 1 Then
                R(n).Diameter = DD / 25.4
            Else
                R(n).Diameter = DD / 10
                R(n).Diameter *= (UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx)
            End If
            ' Area comes from the unrounded diameter and is rounded to DefU decimals. For φ16 in
            ' system 1, 0.62992² × π/4 = 0.31165, stored as 0.312. The diameter is rounded
            ' afterwards to 0.630.
            R(n).SteelArea = Math.Round((R(n).Diameter ^ 2) * PI / (4), DefU)
            R(n).Diameter = Math.Round(R(n).Diameter, DefRoundD)
            R(n).Standard = 2
            R(n).IsTension = False
        Next

        ' φ25 takes the slot right after φ24. The second loop therefore uses n = NewUS + i + 2, so
        ' i = 10 (φ26) lands at NewUS + 12 and i = 17 (φ40) at NewUS + 19.
        n += 1
        DD = 25
        R(n).Name = GREEK_PHI & Math.Round(DD, 0)
        If MyU = 1 Then
            R(n).Diameter = DD / 25.4
        Else
            R(n).Diameter = DD / 10
            R(n).Diameter *= (UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx)
        End If
        R(n).SteelArea = Math.Round((R(n).Diameter ^ 2) * PI / (4), DefU)
        R(n).Diameter = Math.Round(R(n).Diameter, 3)
        R(n).Standard = 2

        'number rebars added @ end
        For i = 10 To 17
            ' DD continues at 26, 28, …, 40 mm for i = 10 to 17, one index beyond the first loop's
            ' pattern to leave room for φ25.
            n = NewUS + i + 1 + 1
            DD = 6 + i * 2
            R(n).Name = GREEK_PHI & Math.Round(DD, 0)
            If MyU = 1 Then
                R(n).Diameter = DD / 25.4
            Else
                R(n).Diameter = DD / 10
                R(n).Diameter *= (UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx)
            End If
            R(n).SteelArea = Math.Round((R(n).Diameter ^ 2) * PI / (4), DefU)
            R(n).Diameter = Math.Round(R(n).Diameter, DefRoundD)
            R(n).Standard = 2

        Next i


    End Sub
#End Region

#Region "Chinese Reinforcement"

    ''' <summary>
    ''' Appends one bar per barDiameters entry, 17 in all, named GB- plus the diameter in mm, all Standard
    ''' 5.
    ''' </summary>
    Public Sub SetUpChineseRebars(ByRef R() As Rebar, MyU As Integer)
        Dim i As Integer
        Dim n As Integer
        Dim DD As Double

        Dim barDiameters As Double() = New Double() {6.0, 6.5, 8.0, 8.2, 10.0, 12.0, 14.0, 16.0, 18.0, 20.0, 22.0, 25.0, 28.0, 32.0, 36.0, 40.0, 50.0}
        Dim DefU As Integer
        Dim DefRoundD As Integer
        If MyU = 6 Then
            DefU = 6
            DefRoundD = 6
        Else
            DefU = 3
            DefRoundD = 3
        End If

        ' GetUpperBound gives 16 for the 17 diameters. The ReDim therefore adds upper bound + 1
        ' slots, and the loop fills NewUS + 1 through NewUS + 17.
        Dim NEWnumChineseBars As Integer = barDiameters.GetUpperBound(0)
        Dim NewUS As Integer = R.GetUpperBound(0)
        ReDim Preserve R(NewUS + NEWnumChineseBars + 1)

        For i = 0 To NEWnumChineseBars
            n = NewUS + i + 1
            DD = barDiameters(i)
            ' Names round to one decimal and drop a trailing zero, so 6.5 gives "GB-6.5" and 8.0
            ' gives "GB-8".
            R(n).Name = "GB-" & Math.Round(DD, 1)
            ' Same millimetre conversion as the metric family. For 8.2 mm in unit system 1 the
            ' diameter is 8.2/25.4 = 0.32283 in, the area is 0.082 in², and the stored diameter is
            ' 0.323.
            If MyU = 1 Then
                R(n).Diameter = DD / 25.4
            Else
                R(n).Diameter = DD / 10
                R(n).Diameter *= (UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx)
            End If
            R(n).SteelArea = Math.Round((R(n).Diameter ^ 2) * PI / (4), DefU)
            R(n).Diameter = Math.Round(R(n).Diameter, DefRoundD)
            ' Standard 5 is shared with the threaded bars. The combo-box filters exempt 5 from the
            ' clamp to 2, so asking for Standard 5 lists both families together.
            R(n).Standard = 5
            R(n).IsTension = False
        Next

    End Sub
#End Region


#Region "Threaded Bars"
    ''' <summary>
    ''' Appends 19 threaded bars. The first 11 barDiameters entries are named GEWI+, the next 5 WR and the
    ''' last 3 E, all Standard 5.
    ''' </summary>
    Public Sub SetUpUsThreadbars(ByRef R() As Rebar, ByRef MyU As Integer)
        Dim i As Integer
        Dim n As Integer
        Dim DD As Double
        ' Nineteen diameters in millimetres. Indices 0–10 get the GEWI+ prefix, 11–15 WR and 16–18
        ' E, and a diameter such as 75 appears in two groups under different names.
        Dim barDiameters As Double() = New Double() {18, 22, 25, 28, 30, 35, 43, 50, 57.5, 63.5, 75, _
                                              26.5, 32, 36, 40, 47, 57, 65, 75}

        Dim DefU As Integer
        Dim DefRoundD As Integer
        If MyU = 6 Then
            DefU = 6
            DefRoundD = 6
        Else
            DefU = 3
            DefRoundD = 3
        End If

        ' Upper bound 18, so R grows by 19. The loop writes NewUS + 1 through NewUS + 19.
        ' SetUpAllDefaultRebars does not call this routine, so a caller must append these bars
        ' explicitly.
        Dim NEWnumChineseBars As Integer = barDiameters.GetUpperBound(0)
        Dim NewUS As Integer = R.GetUpperBound(0)
        ReDim Preserve R(NewUS + NEWnumChineseBars + 1)

        For i = 0 To NEWnumChineseBars
            n = NewUS + i + 1
            DD = barDiameters(i)
            ' Names carry one decimal where needed plus "mm", e.g. 57.5 gives "GEWI+57.5mm" and
            ' 26.5 gives "WR26.5mm".
            If i < 11 Then
                R(n).Name = "GEWI+" & Math.Round(DD, 1) & "mm"
            ElseIf i < 16 Then
                R(n).Name = "WR" & Math.Round(DD, 1) & "mm"
            Else
                R(n).Name = "E" & Math.Round(DD, 1) & "mm"
            End If

            ' Same millimetre-to-active-unit conversion and rounding rules as the metric and
            ' Chinese families.
            If MyU = 1 Then
                R(n).Diameter = DD / 25.4
            Else
                R(n).Diameter = DD / 10
                R(n).Diameter *= (UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx)
            End If
            R(n).SteelArea = Math.Round((R(n).Diameter ^ 2) * PI / (4), DefU)
            R(n).Diameter = Math.Round(R(n).Diameter, DefRoundD)
            R(n).Standard = 5
            R(n).IsTension = False
        Next

    End Sub

#End Region

#Region "Us Wires Diameters"

    ''' <summary>
    ''' Appends 11 wire sizes whose diameters are given in inches. Area is computed from the inch
    ''' diameter and rounded to three decimals, and then both values are scaled to the active unit
    ''' system.
    ''' </summary>
    Public Sub SetUpUsWires(ByRef R() As Rebar, ByRef MyU As Integer)
        Dim i As Integer
        Dim n As Integer = -1

        ' A Nothing array starts at n = -1, so the ReDim creates entries 0 to 10 and the wires
        ' become the whole catalogue.
        If R IsNot Nothing Then n = R.GetUpperBound(0)

        ReDim Preserve R(n + 11)

        i = n + 1
        R(i).Name = "W1.4"
        R(i).Diameter = 0.135
        i += 1
        R(i).Name = "W2.0"
        R(i).Diameter = 0.16
        i += 1
        R(i).Name = "W2.5"
        R(i).Diameter = 0.178
        i += 1
        R(i).Name = "W2.9"
        R(i).Diameter = 0.192
        i += 1
        R(i).Name = "W3.0"
        R(i).Diameter = 0.198
        i += 1
        R(i).Name = "W3.5"
        R(i).Diameter = 0.211
        i += 1
        R(i).Name = "W4.0"
        R(i).Diameter = 0.225
        i += 1
        R(i).Name = "W4.5"
        R(i).Diameter = 0.239
        i += 1
        R(i).Name = "W5.0"
        R(i).Diameter = 0.252
        i += 1
        R(i).Name = "W5.5"
        R(i).Diameter = 0.264
        i += 1
        R(i).Name = "W6.0"
        R(i).Diameter = 0.276

        For i = n + 1 To n + 11
            ' Area is rounded while still in inches. W4.0 with d = 0.225 gives π × 0.050625/4 =
            ' 0.03976, stored as 0.040 before any unit scaling.
            R(i).SteelArea = Round(PI * (R(i).Diameter ^ 2) / 4.0, 3)
            R(i).Standard = 1
            ' Diameter is scaled by the Dx ratio and area by its square, matching SetUpUSrebars,
            ' so US bars and wires share one length basis.
            R(i).Diameter *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx)
            R(i).SteelArea *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx) ^ 2
            ' IsTension True is what the combo-box filter with OptMesh 1 selects. RebarFromString
            ' restores the same flag from a leading "W" in the name.
            R(i).IsTension = True
        Next i

    End Sub

#End Region

#Region "Concrete Design Codes"


    Public Structure DesignCode
        Public Name As String
        Public Edition As String
        Public IsForConcrete As Boolean
        Public IsForSteel As Boolean
        ''' <summary>
        ''' Fb, Fv, Fa and Ft are read as strength-reduction factors when IsAllowable is False and
        ''' as allowable-stress fractions when it is True.
        ''' </summary>
        Public IsAllowable As Boolean 'Used to determine if allowable stress (asd) or strength reduction (lrfd) is used
        Public Fb As Double
        Public Fv As Double
        Public Fa As Double
        Public Ft As Double
    End Structure

    Public Sub SetUpDesignCodes()
        ' Codes is rebuilt with exactly two entries, index 0 for concrete and index 1 for steel.
        ' Any earlier contents are discarded.
        ReDim Codes(1)
        Codes(0).Name = "ACI"
        Codes(0).Edition = "2003"
        Codes(0).IsForConcrete = True
        Codes(0).IsForSteel = False
        Codes(0).IsAllowable = False
        Codes(0).Fb = 0.9
        Codes(0).Fv = 0.65
        Codes(0).Fa = 0.85
        Codes(0).Ft = 0.85

        Codes(1).Name = "ASD 9th"
        Codes(1).Edition = "1991"
        Codes(1).IsForConcrete = False
        Codes(1).IsForSteel = True
        Codes(1).IsAllowable = True
        Codes(1).Fb = 0.6
        Codes(1).Fv = 0.4
        Codes(1).Fa = 0.6
        Codes(1).Ft = 0.6
    End Sub

#End Region

#Region "Concrete code objects"

    ''' <summary>
    ''' Indexed by DesignSections(0).ConcCodeIndex in the redesign routines, whose AllowBending
    ''' value is handed on as the flexural reduction factor PHI_M.
    ''' </summary>
    Public ConcreteCodes() As ConcreteCode
#End Region

#End Region

#Region "REBAR ROUTINES"
    ''' <summary>
    ''' Returns the first entry whose Name matches DES. StrComp with CompareMethod.Text ignores
    ''' case, so "#5" and "#5" differ only in spacing, not case. If nothing matches, the function's
    ''' default Rebar (empty name, zero sizes) is returned.
    ''' </summary>
    Public Function RebarFrom(ByVal Source() As Rebar, ByVal DES As String) As Rebar
        Dim I As Integer
        Dim N2 As Integer = Source.GetUpperBound(0)
        DES = DES.ToUpper
        For I = 0 To N2
            If StrComp(DES, Source(I).Name, CompareMethod.Text) = 0 Then
                RebarFrom = Source(I)
                Exit For
            End If
        Next I
    End Function
    ''' <summary>
    ''' Picks the bar with the smallest diameter that is not smaller than D. The difference is
    ''' rounded to six decimals so values equal up to floating noise count as a match. For D = 0.6
    ''' over the US bars, #5 (0.625) beats #6 (0.75). If D exceeds every bar, N2 stays -1 and a
    ''' default Rebar is returned.
    ''' </summary>
    Public Function RebarFromDiameter(ByVal Source() As Rebar, ByVal D As Double) As Rebar
        Dim I As Integer
        Dim N2 As Integer = -1
        ' Starting at 1000000 - D makes any non-negative difference below one million qualify on
        ' the first hit. The strict < keeps the earliest bar when two have the same diameter.
        Dim DLast As Double = 1000000 - D
        Dim DTemp As Double
        For I = 0 To Source.GetUpperBound(0) Step 1
            DTemp = Round(Source(I).Diameter - D, 6)
            If DTemp < DLast And DTemp >= 0 Then
                DLast = DTemp
                N2 = I
            End If
        Next I
        If N2 >= 0 Then
            RebarFromDiameter = Source(N2)
        End If
    End Function

    ''' <summary>
    ''' Shorthand for OptMesh 0, which lists every bar of the requested standard whether or not it
    ''' is a wire.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As ComboBox, ByVal Source() As Rebar, ByVal Standard As Integer)
        UploadARebarCBXBase(target, Source, Standard, 0)
    End Sub

    ''' <summary>
    ''' OptMesh -1 lists non-wire bars only, 0 lists all bars and 1 lists wires only. Standard 0
    ''' disables the standard filter. Items are appended, so the caller clears the combo box first
    ''' if a fresh list is wanted.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As ComboBox, ByVal Source() As Rebar, ByVal Standard As Integer, ByRef OptMesh As Integer)
        Dim i As Integer

        Dim N2 As Integer = Source.GetUpperBound(0)

        Select Case OptMesh
            Case -1
                For i = 0 To N2
                    If Standard = 0 Then  'Normal Rebars only
                        If Source(i).IsTension = False Then ' Only normal Rebar
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        ' Standards other than 5 are clamped to at most 2, so a request for 3 or 4
                        ' lists the Standard 2 metric family, while 1 stays with the US family and
                        ' 5 lists Chinese and threaded bars.
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard And Source(i).IsTension = False Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If
                Next i
            ' With Standard 0 every entry is added, including wires and threaded bars.
            Case 0
                For i = 0 To N2
                    If Standard = 0 Then 'ADD IT, IT DOESNT MATTER
                        target.Items.Add(Source(i).Name)
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
            Case 1
                'OptMesh=1 >> MESH Standard Elem: meshed or not
                For i = 0 To N2
                    If Standard = 0 Then
                        If Source(i).IsTension Then  ' only wire meshed
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        ' In the wire-only case the clamp also applies to 5, so Standard 5 with
                        ' OptMesh 1 searches Standard 2 wires. The wires built here are Standard
                        ' 1.
                        Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        If Source(i).Standard = Standard And Source(i).IsTension Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
        End Select
    End Sub
    ''' <summary>
    ''' Same filtering as the ComboBox overload of UploadARebarCBX. It exists as a separately named
    ''' entry point, which the three-argument overload uses.
    ''' </summary>
    Public Sub UploadARebarCBXBase(ByRef target As ComboBox, ByVal Source() As Rebar, ByVal Standard As Integer, ByRef OptMesh As Integer)
        Dim i As Integer

        Dim N2 As Integer = Source.GetUpperBound(0)

        Select Case OptMesh
            Case -1
                For i = 0 To N2
                    If Standard = 0 Then  'Normal Rebars only
                        If Source(i).IsTension = False Then ' Only normal Rebar
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard And Source(i).IsTension = False Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If
                Next i
            Case 0
                For i = 0 To N2
                    If Standard = 0 Then 'ADD IT, IT DOESNT MATTER
                        target.Items.Add(Source(i).Name)
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
            Case 1
                'OptMesh=1 >> MESH Standard Elem: meshed or not
                For i = 0 To N2
                    If Standard = 0 Then
                        If Source(i).IsTension Then  ' only wire meshed
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        If Source(i).Standard = Standard And Source(i).IsTension Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
        End Select
    End Sub

    ''' <summary>
    ''' Same filter rules as the ComboBox version, applied to the other combo-box type this program
    ''' uses.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As Elegant.Ui.ComboBox, ByVal Source() As Rebar, ByVal Standard As Integer, ByRef OptMesh As Integer)
        Dim i As Integer

        Dim N2 As Integer = Source.GetUpperBound(0)

        Select Case OptMesh
            Case -1
                For i = 0 To N2
                    If Standard = 0 Then  'Normal Rebars only
                        If Source(i).IsTension = False Then ' Only normal Rebar
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard And Source(i).IsTension = False Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If
                Next i
            Case 0
                For i = 0 To N2
                    If Standard = 0 Then 'ADD IT, IT DOESNT MATTER
                        target.Items.Add(Source(i).Name)
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
            Case 1
                'OptMesh=1 >> MESH Standard Elem: meshed or not
                For i = 0 To N2
                    If Standard = 0 Then
                        If Source(i).IsTension Then  ' only wire meshed
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        If Source(i).Standard = Standard And Source(i).IsTension Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
        End Select
    End Sub

    ''' <summary>
    ''' Late-bound fallback: target only needs an Items collection with an Add method, so any
    ''' list-like control that lacks a typed overload lands here.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As Object, ByVal Source() As Rebar, ByVal Standard As Integer, ByRef OptMesh As Integer)
        Dim i As Integer

        Dim N2 As Integer = Source.GetUpperBound(0)

        Select Case OptMesh
            Case -1
                For i = 0 To N2
                    If Standard = 0 Then  'Normal Rebars only
                        If Source(i).IsTension = False Then ' Only normal Rebar
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard And Source(i).IsTension = False Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If
                Next i
            Case 0
                For i = 0 To N2
                    If Standard = 0 Then 'ADD IT, IT DOESNT MATTER
                        target.Items.Add(Source(i).Name)
                    Else
                        If Standard <> 5 Then  ' Non threaded?
                            Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        End If
                        If Source(i).Standard = Standard Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
            Case 1
                'OptMesh=1 >> MESH Standard Elem: meshed or not
                For i = 0 To N2
                    If Standard = 0 Then
                        If Source(i).IsTension Then  ' only wire meshed
                            target.Items.Add(Source(i).Name)
                        End If
                    Else
                        Standard = Min(Standard, 2) 'proceed with Global standard (2); no mixing
                        If Source(i).Standard = Standard And Source(i).IsTension Then 'add it to combobox
                            target.Items.Add(Source(i).Name)
                        End If
                    End If

                Next i
        End Select
    End Sub

    ''' <summary>
    ''' Writes Name, Standard, Diameter and SteelArea separated by DIVS and ends the record with
    ''' CRLF. RebarFromString reads the fields back in the same order. IsTension is not written.
    ''' </summary>
    Public Function RebarToString(ByRef R As Rebar, ByRef DIVS As String) As String
        ' An empty name is replaced by a single space, and because R is ByRef the caller's rebar
        ' keeps that space afterwards.
        If R.Name = "" Then R.Name = " "
        RebarToString = R.Name & DIVS & R.Standard & DIVS & R.Diameter & DIVS & R.SteelArea & vbCrLf
    End Function
    ''' <summary>
    ''' Reads one record written by RebarToString, with n acting as the read cursor that
    ''' GetTextToCharNew advances past each field. The last field is read without a separator
    ''' because it ends the record.
    ''' </summary>
    Public Sub RebarFromString(ByRef e As String, ByRef R As Rebar, ByRef DIVS As String, ByRef n As Integer)
        R.Name = ModMain.GetTextToCharNew(e, n, DIVS)
        ' Replace changes every occurrence of the letter, not just the leading one, so "D16"
        ' becomes "φ16" and a name holding more D's would change throughout.
        If R.Name.StartsWith("D") Then R.Name = R.Name.Replace("D", GREEK_PHI)
        If R.Name.StartsWith("F") Then R.Name = R.Name.Replace("F", GREEK_PHI)

        ' The three numeric fields are converted implicitly from text, so a malformed field raises
        ' a conversion error to the caller.
        R.Standard = ModMain.GetTextToCharNew(e, n, DIVS)
        R.Diameter = ModMain.GetTextToCharNew(e, n, DIVS)
        R.SteelArea = ModMain.GetTextToCharNew(e, n)
        R.IsTension = False
        ' IsTension is not stored in the record. It is rebuilt from the name, and any name
        ' starting with W counts as a wire.
        If R.Name.StartsWith("W") Then R.IsTension = True
    End Sub
    ''' <summary>
    ''' Applies the single-bar overload to every entry. A Nothing array is skipped without error.
    ''' </summary>
    Public Sub ModifyUnits_Rebar(ByRef R() As Rebar, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        Dim i As Integer
        If R IsNot Nothing Then
            For i = 0 To R.GetUpperBound(0)
                ModifyUnits_Rebar(R(i), U, DoRound)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Area uses the converter's CrossSectionArea factor and diameter its D factor. Rounding, when
    ''' requested, uses decimal counts taken from the converter's m and i fields plus 2 and 1.
    ''' </summary>
    Public Sub ModifyUnits_Rebar(ByRef R As Rebar, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        R.SteelArea *= U.CrossSectionArea
        R.Diameter *= U.D
        If DoRound Then
            R.SteelArea = Math.Round(R.SteelArea, U.m + 2)
            R.Diameter = Math.Round(R.Diameter, U.i + 1)
        End If
    End Sub
    ''' <summary>
    ''' Writes one element named GENNAME with an id attribute and Name, Diameter, Ast and Standard
    ''' children. Numbers are turned into text implicitly, so the current culture's number format
    ''' applies. ReadRebarXML reads the same child names.
    ''' </summary>
    Sub WriteRebarToXML(ByRef x As XmlWriter, ByRef id As String, ByRef R As Rebar, Optional ByVal GENNAME As String = "Rebar_steel")
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("id", id)
        x.WriteElementString("Name", R.Name)
        x.WriteElementString("Diameter", R.Diameter)
        x.WriteElementString("Ast", R.SteelArea)
        x.WriteElementString("Standard", R.Standard)
        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Reads the children that WriteRebarToXML produces and ignores any other element names. Fields
    ''' that are absent leave R's existing values in place.
    ''' </summary>
    Sub ReadRebarXML(ByRef xL As XmlNode, ByRef R As Rebar)
        ' With On Error Resume Next, a child whose text cannot be converted is skipped and the
        ' remaining children are still read.
        On Error Resume Next
        Dim X As XmlNode
        For Each X In xL.ChildNodes
            Select Case X.LocalName
                Case "Name" : R.Name = X.InnerText
                Case "Diameter" : R.Diameter = X.InnerText
                Case "Ast" : R.SteelArea = X.InnerText
                Case "Standard" : R.Standard = X.InnerText
            End Select
        Next X
    End Sub
#End Region

#Region "MOMENT OF INERTIA PROPERTIES"
    'Rectangular Shapes
    Public Function I_rect(ByVal MyW As Double, ByVal MyH As Double) As Double
        ' Second moment of a W by H rectangle about its own centroid. For example, 12 × 20 gives
        ' 12 × 8000/12 = 8000.
        I_rect = 1 / 12 * MyW * MyH ^ 3
    End Function

    'T-Beam
    Public Function A_Tbeam(ByVal B As Double, ByVal Bw As Double, ByVal Tf As Double, ByVal D As Double) As Double
        ' Flange area plus the web below the flange. For B = 48, Tf = 6, D = 24 and Bw = 12 this
        ' gives 288 + 216 = 504.
        A_Tbeam = B * Tf + (D - Tf) * Bw
    End Function
    Public Function I_Tbeam(ByVal B As Double, ByVal Bw As Double, ByVal Tf As Double, ByVal D As Double) As Double
        ' Returns B·D³/12, the inertia of the full-width rectangle of depth D. Bw and Tf do not
        ' enter the result.
        I_Tbeam = 1 / 12 * B * D ^ 3
    End Function

#End Region

#Region "ULTIMATE RESISTANCES"

#Region "MINIMUM MID-HEIGHT REINFORCEMENT FOR DIAPHRAGM WALLS"

#End Region

#Region "FLEXURAL CAPACITY"

#Region "RECTANGULAR SECTIONS"

    ''' <summary>
    ''' Nominal flexural capacity of a rectangular section times PHI_M, returned in the active
    ''' moment unit. TopM True puts the top bars (RStop) in tension and the bottom bars in
    ''' compression. The work is done on a converted copy, so SL_1 is not changed.
    ''' </summary>
    Public Function Mn_Conc_Rect(ByRef SL_1 As ConcreteSection, ByVal TopM As Boolean, ByRef PHI_M As Double, ByRef MyU As Integer) As Double
        Dim Copy_Rebar As Boolean = True  'CB272 must be kept TRUE for generality
        Dim K As Double
        Dim D As Double = 0, Dt As Double = 0, eT As Double = 0
        Dim Ast As Double = 0, Asb As Double = 0
        Dim tempA1 As Double
        Dim Cc As Double
        Dim Fyll As Double
        Dim CStress As Double
        Dim SteelTensileF As Double
        Dim SteelComprF As Double
        Dim Dsteel As Double
        Dim Dcompsteel As Double
        Dim es As Double 'steel strain
        Dim Rn As Double
        Dim Asp As Double
        Dim Ff As Double
        Dim UC As UnitConversions.UnitConversion
        Dim SL As New ConcreteSection(0)
        ' UC converts from the active system to UnitConvert(0). The copy SL is converted only when
        ' MyU > 1, and the final K is divided by UC.Moment to return to active units.
        UC = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        SL_1.Copy(SL)

        If MyU > 1 Then SL.ModifyUnits(UC, False)

        Try
            ' Rn is the modular ratio 29000 / Ec, where Ec = 57000·√(f'c in psi)/1000 in ksi. For
            ' f'c = 4 this gives Ec ≈ 3605 and Rn ≈ 8.04.
            Rn = 29000.0! / (57000.0! * Sqrt(SL.ConcreteStrength * 1000.0!) / 1000.0!)

            ' CentreCoord is measured from the face the bar group belongs to. Dsteel is therefore
            ' the depth of the tension steel from the compression face, and Dcompsteel the depth
            ' of the compression steel from that same face.
            Select Case TopM
                Case True
                    Ast = SL.RStop(0).SteelArea
                    Asb = SL.RSbot(0).SteelArea
                    Dsteel = SL.Height - SL.RStop(0).CentreCoord
                    Dcompsteel = SL.RSbot(0).CentreCoord
                Case False
                    Ast = SL.RSbot(0).SteelArea
                    Asb = SL.RStop(0).SteelArea
                    Dsteel = SL.Height - SL.RSbot(0).CentreCoord
                    Dcompsteel = SL.RStop(0).CentreCoord
            End Select
            ' Scaling by (Rn-1)/Rn means Rn·Asb below equals (Rn-1)·As'. The quadratic then counts
            ' the compression steel net of the concrete it displaces.
            Asb = Asb * (Rn - 1) / Rn
            'D Calcs
            tempA1 = (2 * Rn * (Ast + Asb)) ^ 2 + 4 * SL.FlangeWidth * 2 * Rn * (Dsteel * Ast + Dcompsteel * Asb)
            ' D is the positive root of b·D²/2 + (Rn-1)As'(D-d') = Rn·As(d-D), the elastic cracked
            ' neutral-axis depth. For b = 12, As = 1, no compression steel and d = 10, this gives
            ' D ≈ 3.05.
            D = (-2 * Rn * (Ast + Asb) + Sqrt(tempA1)) / (2 * SL.FlangeWidth)
            'solve for Stress conditions of the slab
            SteelTensileF = SL.SteelYieldStrength / 29000.0
            SteelComprF = SteelTensileF

            ' Concrete top strain when the tension steel just yields, by similar triangles about
            ' D. For the example above, 3.05 × 0.00207/6.95 ≈ 0.00091, below 0.003, so the first
            ' branch applies.
            Cc = D * SteelTensileF / (Dsteel - D)
            ' Compression-steel strain in the same linear strain profile as Cc.
            Asp = SteelTensileF * (D - Dcompsteel) / (Dsteel - D)
            ' Case 1: tension steel yields while concrete and compression steel stay below their
            ' limits. Forces scale with strain ratios, and the concrete block 0.85·D deep is
            ' scaled by Cc/0.003.
            If Asp <= SteelComprF And Cc <= 0.003 Then
                'NO NEED TO USE C
                Ff = Ast * SL.SteelYieldStrength
                ' Compression steel force is proportional to its strain, fy × As' × (strain/yield
                ' strain), so it reaches As'·fy only at yield.
                Fyll = Asb * SL.SteelYieldStrength * Asp / SteelComprF
                Dt = 0.85 * D 'CB272
                CStress = Cc / 0.003 * (Dt * 0.85 * SL.ConcreteStrength * SL.FlangeWidth) 'CB272
            Else
                'make steel yield
                Cc = 0.003
                ' Case 2 fixes the concrete strain at 0.003 and recomputes the tension and
                ' compression steel strains from the same neutral axis D.
                es = Cc * (Dsteel - D) / D
                Asp = Cc * (D - Dcompsteel) / D
                ' Used only when neither steel layer reaches yield strain with the concrete at
                ' 0.003. Both steel forces are then taken in proportion to their strains.
                If Asp <= SteelComprF And es <= SteelComprF Then
                    Ff = es * Ast * SL.SteelYieldStrength / SteelComprF
                    Fyll = Asb * SL.SteelYieldStrength * Asp / SteelComprF
                    Dt = 0.85 * D  'CB272
                    CStress = Cc / 0.003 * (Dt * 0.85 * SL.ConcreteStrength * SL.FlangeWidth) 'CB272
                Else
                    ' Case 3 fixes the compression steel at yield and back-computes the tension
                    ' strain eT and concrete strain Cc from it.
                    Asp = SteelComprF
                    eT = (Dsteel - D) * Asp / (D - Dcompsteel)
                    Cc = D * Asp / (D - Dcompsteel)
                    ' Accepted only if the tension steel is still elastic and the concrete is
                    ' within 0.003. Otherwise the fully plastic fallback below applies.
                    If eT <= SteelComprF And Cc <= 0.003 Then
                        Ff = eT * Ast * SL.SteelYieldStrength / SteelComprF
                        Fyll = Asb * SL.SteelYieldStrength * Asp / SteelComprF
                        Dt = 0.85 * D  'CB272
                        CStress = Cc / 0.003 * (Dt * 0.85 * SL.ConcreteStrength * SL.FlangeWidth) 'cb272
                    Else
                        ' Fully plastic fallback: tension steel at fy, Whitney block depth
                        ' As·fy/(0.85·f'c·b), compression steel force set to zero.
                        Ff = Ast * SL.SteelYieldStrength
                        Dt = Ff / (SL.FlangeWidth * 0.85 * SL.ConcreteStrength)
                        CStress = Ff
                        Fyll = 0.0
                    End If
                End If
            End If

            'NOW CALC MOMENT ARMS FROM BOTTOM OF C
            K = Ff * (Dsteel - D) + (D - Dcompsteel) * Fyll + CStress * (D - Dt / 2)
            ' Divides by 12 to turn the inch-based moment into the foot-based unit used elsewhere
            ' in these routines.
            K /= 12

        Catch ex As Exception
        End Try

        ' If the Try block failed before K was assigned, K is still 0, so the function returns 0
        ' rather than raising.
        K = K * (1.0 / UC.Moment)
        Mn_Conc_Rect = PHI_M * K
    End Function


    ''' <summary>
    ''' Area of the section times the unit weight g, divided by ConvLD². Simple sections use Height
    ''' × FlangeWidth, flanged types use A_Tbeam, and every other type keeps S.Area. For example,
    ''' ConvLD = 12, a 12 × 12 section and g = 0.15 give 144 × 0.15/144 = 0.15.
    ''' </summary>
    Public Function W_Slab(ByRef S As ConcreteSection, ByVal MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef g As Double) As Double
        'This routine will return the slab cross sectional area for the wall and predefined hinged sections
        'Will convert units to be usable and it will return the area. Just treated as a simplified section with the lowest value
        Dim A As Double
        Dim yb As Double
        Dim L As Double = MyI.ConvLD
        Dim L2 As Double = L ^ 2

        yb = g
        A = S.Area
        Select Case S.Type
            Case ConcType.Simple
                A = S.Height * S.FlangeWidth
            Case ConcType.T_Beam, ConcType.IMinus_beam, ConcType.UP_IBeam, ConcType.LCurvedI
                A = A_Tbeam(S.FlangeWidth, S.WebThickness, S.FlangeThickness, S.Height)
        End Select

        W_Slab = A * yb / L2
    End Function

    ''' <summary>
    ''' Effective (Branson-type) inertia of a rectangular section under moment M, capped at the
    ''' gross inertia. Utemp is the caller's active-to-base converter, and the result is converted
    ''' back to the active second-moment unit.
    ''' </summary>
    Public Function Ieff_ConcRect(ByRef S As ConcreteSection, ByVal Esteel As Double, ByVal M As Double,
                                  ByRef MyU As Integer, ByRef Utemp As UnitConversions.UnitConversion) As Double
        Dim Mcr As Double, Ig As Double, Icr As Double, Yc As Double, Ie As Double
        Dim SC As New ConcreteSection(0)
        ' S itself is converted in place for the calculation. SC keeps the original so that S can
        ' be restored at the end, even when an inner step fails.
        If MyU >= 2 Then
            S.Copy(SC)
            Esteel *= Utemp.E
            M *= Utemp.Moment
            S.ModifyUnits(Utemp, False)
        End If
        Try
            I_RectBeamUncracked(S, Esteel, Yc)
            Ig = I_rect(S.FlangeWidth, S.Height)
            ' Cracking moment fr·Ig/(h/2), with fr = 7.5·√(f'c psi)/1000 in ksi.
            Mcr = Ig * Sqrt(S.ConcreteStrength * 1000) * 7.5 / (1000 * S.Height / 2)
            ' Uncracked when |M| ≤ Mcr, so Ie is simply Ig.
            If Abs(M) <= Mcr Then
                Ie = Ig
            Else
                Try
                    ' The sign of M picks which face cracks: positive M uses the bottom-tension
                    ' cracked inertia, negative M the top-tension one.
                    If M >= 0 Then
                        Icr = I_RectCrackBot(S, Esteel)
                    Else
                        Icr = I_RectCrackTOP(S, Esteel)
                    End If
                    ' For example, Mcr/|M| = 0.5 gives Ie = 0.125·Ig + 0.875·Icr. Min with Ig
                    ' keeps Ie from exceeding the gross value.
                    Ie = (Mcr / Abs(M)) ^ 3 * Ig + (1 - (Mcr / Abs(M)) ^ 3) * Icr
                    Ie = Min(Ie, Ig)
                Catch ex As Exception
                    Ie = 0
                End Try
            End If
        Catch ex As Exception
            Ie = 0
        End Try
        ' S is restored from SC and Ie is scaled by the base-to-active SecondMoment ratio. With
        ' MyU = 1 neither step runs.
        If MyU >= 2 Then
            SC.Copy(S)
            Ie *= UnitConvert(0).SecondMoment / UnitConvert(MyU - 1).SecondMoment
        End If
        Return Ie
    End Function

    ''' <summary>
    ''' Transformed uncracked section with n = Esteel/Ec. Yc returns the centroid height measured
    ''' from the bottom face, and the function returns the concrete inertia about Yc plus
    ''' n·As·distance² for both bar groups.
    ''' </summary>
    Public Function I_RectBeamUncracked(ByRef S As ConcreteSection, ByVal Esteel As Double, ByRef Yc As Double) As Double
        Dim H As Double, B As Double, AsTop As Double, AsBot As Double, Ctop As Double, Cbot As Double, Ig As Double
        Dim n As Double = Esteel / S.ElasticModulus
        H = S.Height
        B = S.FlangeWidth
        Ctop = S.RStop(0).CentreCoord
        Cbot = S.RSbot(0).CentreCoord
        AsTop = S.RStop(0).SteelArea
        AsBot = S.RSbot(0).SteelArea
        ' First moment about the bottom face. Concrete contributes B·H²/2, top steel sits at H -
        ' Ctop and bottom steel at Cbot, each weighted by (n-1) for the displaced concrete.
        Dim Qs As Double = B * H * H / 2 + AsTop * (n - 1) * (H - Ctop) + AsBot * (n - 1) * Cbot
        Dim At As Double = B * H + AsTop * (n - 1) + AsBot * (n - 1)
        Try
            Yc = Qs / At
        Catch ex As Exception
            Yc = H / 2
        End Try
        ' Concrete rectangle about the axis at Yc, taken as two parts, each B·(distance)³/3. With
        ' no steel and B = 12, H = 20 this gives Yc = 10 and 8000, the same as I_rect.
        Ig = B * Yc ^ 3 / 3 + B * (H - Yc) ^ 3 / 3
        Return n * (AsBot * (Yc - Cbot) ^ 2 + AsTop * (H - Ctop - Yc) ^ 2) + Ig
    End Function

    Public Function M_CrackedRectBeam(ByRef S As ConcreteSection, ByVal Esteel As Double, ByVal M As Double) As Double
        ' fr = 7.5·√(f'c psi)/1000 ksi. For f'c = 4 this is 0.474 ksi.
        Dim fr As Double = Sqrt(S.ConcreteStrength * 1000) * 7.5 / 1000
        Dim Ig As Double, Mcr As Double, Yc As Double
        Ig = I_RectBeamUncracked(S, Esteel, Yc)
        ' Positive M puts the bottom face in tension, so the fibre distance is Yc. Negative M uses
        ' the top distance H - Yc. Dividing by 12 gives the foot-based unit. For Ig = 8000, Yc =
        ' 10 and f'c = 4 the result is about 31.6.
        If M >= 0 Then
            Try
                Mcr = Ig * fr / Yc / 12
            Catch ex As Exception
                Mcr = 0
            End Try
        Else
            Try
                Mcr = Ig * fr / (S.Height - Yc) / 12
            Catch ex As Exception
                Mcr = 0
            End Try
        End If
        Return Mcr
    End Function

    ''' <summary>
    ''' Cracked inertia with the bottom bars in tension. The neutral-axis depth x from the top
    ''' solves B·x²/2 + [(n-1)As' + n·As]·x - [(n-1)d'·As' + n·As·d] = 0. Returns 0 when no
    ''' non-negative real root exists.
    ''' </summary>
    Public Function I_RectCrackBot(ByRef S As ConcreteSection, ByVal Esteel As Double) As Double
        Dim dBot As Double = S.RSbot(0).CentreCoord
        Dim dTop As Double = S.RStop(0).CentreCoord
        Dim d As Double = S.Height - dBot
        Dim B As Double = S.FlangeWidth
        Dim AsTop As Double = S.RStop(0).SteelArea
        Dim AsBot As Double = S.RSbot(0).SteelArea
        Dim X1 As Double, X2 As Double
        Dim n As Double = Esteel / S.ElasticModulus
        Dim Icr As Double, Ics As Double, Ist As Double
        Dim qa As Double = B / 2
        Dim qb As Double = (n - 1) * AsTop + n * AsBot
        Dim qc As Double = -(n - 1) * dTop * AsTop - n * AsBot * d
        If Solve_Quadratic(X1, X2, qa, qb, qc) Then
            ' The larger root is the physical neutral-axis depth, because the other root of this
            ' quadratic is negative for positive areas.
            X1 = Max(X1, X2)
            If X1 >= 0 Then
                ' Concrete above x about the neutral axis, plus transformed top and bottom steel.
                ' Max with 0 keeps rounding from yielding a negative inertia.
                Dim Icc As Double = B * X1 ^ 3 / 3
                Ics = (n - 1) * AsTop * (X1 - dTop) ^ 2
                Ist = n * AsBot * (d - X1) ^ 2
                Icr = Icc + Ics + Ist
                Icr = Max(Icr, 0)
            End If
        End If
        Return Icr
    End Function

    ''' <summary>
    ''' Counterpart of I_RectCrackBot for negative moment. The same quadratic is solved with the
    ''' roles of the two bar groups swapped, and 0 is returned when no usable root exists.
    ''' </summary>
    Public Function I_RectCrackTOP(ByRef S As ConcreteSection, ByVal Esteel As Double) As Double
        Dim dTop As Double = S.RStop(0).CentreCoord
        Dim dBot As Double = S.RSbot(0).CentreCoord
        Dim d As Double = S.Height - dBot
        Dim B As Double = S.FlangeWidth
        Dim AsBot As Double = S.RSbot(0).SteelArea
        Dim AsTop As Double = S.RStop(0).SteelArea
        Dim X1 As Double, X2 As Double
        Dim n As Double = Esteel / S.ElasticModulus
        Dim Icr As Double, Ics As Double, Ist As Double
        Dim qa As Double = B / 2
        Dim qb As Double = (n - 1) * AsBot + n * AsTop
        Dim qc As Double = -(n - 1) * dBot * AsBot - n * AsTop * d
        If Solve_Quadratic(X1, X2, qa, qb, qc) Then
            X1 = Max(X1, X2)
            If X1 >= 0 Then
                Dim Icc As Double = B * X1 ^ 3 / 3
                Ics = (n - 1) * AsBot * (X1 - dBot) ^ 2
                Ist = n * AsTop * (d - X1) ^ 2
                Icr = Icc + Ics + Ist
                Icr = Max(Icr, 0)
            End If
        End If
        Return Icr
    End Function

    ''' <summary>
    ''' Plastic centroid measured from the bottom bar level. Force-weighted arms are taken about
    ''' that level, so the bottom steel has zero arm. With equal top and bottom steel, H = 20 and
    ''' both covers 2, the result is 8, i.e. mid-depth.
    ''' </summary>
    Public Function X_PLCentroid_Rect(ByRef S As ConcreteSection) As Double
        Dim Fst As Double = S.RStop(0).SteelArea * S.SteelYieldStrength
        Dim Fcc As Double
        Dim Fsb As Double = S.RSbot(0).SteelArea * S.SteelYieldStrength
        Fcc = 0.85 * S.Height * S.FlangeWidth
        Return (Fst * (S.Height - S.RStop(0).CentreCoord - S.RSbot(0).CentreCoord) + Fcc * (S.Height / 2 - S.RSbot(0).CentreCoord)) / (Fst + Fcc + Fsb)
    End Function

    ''' <summary>
    ''' Balanced condition of a rectangular column (concrete at 0.003 while the tension steel
    ''' yields). Pb and Mb are returned through the ByRef arguments, and the function returns the
    ''' balanced eccentricity eb measured from the plastic centroid.
    ''' </summary>
    Public Function eB_RectCol(ByRef S As ConcreteSection, ByRef Pb As Double, ByRef Mb As Double) As Double
        Dim AsBot As Double = S.RSbot(0).SteelArea
        Dim AsTop As Double = S.RStop(0).SteelArea
        Dim Cconc As Double, Csteel As Double
        Dim T As Double = S.RSbot(0).SteelArea * S.SteelYieldStrength
        Dim d As Double = S.Height - S.RSbot(0).CentreCoord
        Dim dp As Double = S.RStop(0).CentreCoord
        Dim Xpl As Double = X_PLCentroid_Rect(S)
        Dim cb As Double
        Dim B1 As Double = 0.85
        Dim ey As Double = S.SteelYieldStrength / 29000
        Dim Es As Double = 29000
        ' Balanced neutral axis cb = 0.003·Es·d/(fy + 0.003·Es), written in psi with 0.003 × 29000
        ' ksi = 87000 psi. For fy = 60 and d = 17, cb = 87000 × 17/147000 ≈ 10.06.
        cb = 87000 * d / (S.SteelYieldStrength * 1000 + 87000)
        Dim ab As Double = cb * B1
        ' Whitney block force 0.85·f'c·b·a with a = β1·cb, using β1 fixed at 0.85 here.
        Cconc = 0.85 * S.ConcreteStrength * S.FlangeWidth * B1 * cb
        ' Compression steel stress is its strain at cb times Es, limited to yield strain, minus
        ' 0.85·f'c for the concrete it displaces.
        Csteel = Min((cb - S.RStop(0).CentreCoord) * 0.003 / cb, ey) * Es * AsTop - 0.85 * S.ConcreteStrength * AsTop
        Pb = Cconc + Csteel - T
        ' Moments of the concrete, the compression steel and the tension steel about the plastic
        ' centroid, divided by Pb. The resulting eb is in the section's length unit.
        Dim eb As Double = (Cconc * (d - ab / 2 - Xpl) + Csteel * (d - dp - Xpl) + T * Xpl) / Pb
        ' Mb is Pb·eb converted to the foot-based unit by the division by 12.
        Mb = Pb * eb / 12
        Return eb
    End Function

    ''' <summary>
    ''' Design axial capacity φ·Pn of a rectangular slab at the eccentricity implied by M and P. Mu
    ''' is replaced by φ·Mn at that eccentricity. φ follows the tension strain via F_Conc.
    ''' </summary>
    Public Function Pu_RectSlab(ByRef S As ConcreteSection, ByRef M As Double, ByRef P As Double, ByRef Mu As Double, ByRef MyU As Integer) As Double
        Dim ecc As Double, et As Double, PuCap As Double
        Dim PHI As Double = 0.9
        Dim PHI_M As Double = 0.9
        Dim SC As New ConcreteSection(0)
        Dim Mt As Double, Mut As Double, Pt As Double
        Dim UC As UnitConversions.UnitConversion
        S.Copy(SC)
        Mt = M
        Mut = Mu
        Pt = P
        ' Conversion to base units happens only for unit systems 2 and above. The force factor is
        ' read from the converter's PoissonRatio field, as the other routines here do.
        If MyU >= 2 Then UC = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        If MyU >= 2 Then
            SC.ModifyUnits(UC, False)
            Mt *= UC.Moment
            Mut *= UC.Moment
            Pt *= UC.PoissonRatio
        End If
        Try
            X_PLCentroid_Rect(SC)
            ' ecc = M/P × 12 in the length unit. When P = 0 and M ≠ 0, ecc keeps its initial 0, so
            ' the concentric capacity is returned.
            If P <> 0 Then
                ecc = M / P * 12
            ElseIf P = 0 And M = 0 Then
                ecc = 0
            End If
            ' Mut is overwritten with Mn and et with the tension strain for the region that
            ' Pn_RectConc selects.
            Dim Pn As Double = Pn_RectConc(SC, ecc, Mut, et)
            ' For region III et is 0.006, which yields 0.9. For region II et comes from the solved
            ' neutral axis.
            PHI = F_Conc(et, 0)
            PHI_M = PHI
            PuCap = Pn * PHI
            Mut *= PHI_M
        Catch ex As Exception
        End Try
        ' The moment and force results go back from base to active units. Mu then returns the
        ' design moment to the caller.
        If MyU >= 2 Then
            Mut = Mut * UnitConvert(0).Moment / UnitConvert(MyU - 1).Moment
            PuCap *= UnitConvert(0).PoissonRatio / UnitConvert(MyU - 1).PoissonRatio
        End If
        Mu = Mut
        Return PuCap
    End Function

    ''' <summary>
    ''' Nominal axial capacity at eccentricity e. It compares e with the balanced eccentricity to
    ''' choose compression-controlled region II or tension-controlled region III, and caps both at
    ''' the squash load P0. Mn and et are outputs.
    ''' </summary>
    Public Function Pn_RectConc(ByRef S As ConcreteSection, ByVal e As Double, ByRef Mn As Double, ByRef et As Double) As Double
        Dim eb As Double
        Dim P0 As Double = Pn_RegionI_RectConc(S)
        et = 0
        Dim Pn As Double, Pb As Double, Mb As Double
        eb = eB_RectCol(S, Pb, Mb)
        ' e < eb is compression-controlled. e > eb is tension-controlled with et fixed at 0.006.
        ' An exact tie returns the balanced Pb and Mb.
        If e < eb Then
            Pn = Pn_RegionII_RectConc(S, e, Mn, et)
            ' Capping at P0 also resets Mn to P0·e/12, so the moment stays consistent with the
            ' capped load.
            If Pn > P0 Then
                Pn = P0
                Mn = P0 * e / 12
            End If
        ElseIf e > eb Then
            Pn = Pn_RegionIII_RectConc(S, e, Mn)
            et = 0.006
            If Pn > P0 Then
                Pn = P0
                Mn = P0 * e / 12
            End If
        Else
            Pn = Pb
            Mn = Mb
        End If
        Return Pn
    End Function

    Public Function Pn_RegionI_RectConc(ByRef S As ConcreteSection) As Double
        ' Squash load: 0.85·f'c on the net concrete area plus fy on both bar groups.
        Return 0.85 * S.ConcreteStrength * (S.FlangeWidth * S.Height - S.RSbot(0).SteelArea - S.RStop(0).SteelArea) + S.SteelYieldStrength * (S.RSbot(0).SteelArea + S.RStop(0).SteelArea)
    End Function

    ''' <summary>
    ''' Compression-controlled capacity. The neutral-axis depth X solves a cubic from moment
    ''' equilibrium about the load point, with the compression steel assumed yielded and the tension
    ''' steel elastic at 0.003·(d-X)/X. If no root is found, the squash load is returned.
    ''' </summary>
    Public Function Pn_RegionII_RectConc(ByRef S As ConcreteSection, ByRef e As Double, ByRef Mn As Double, ByRef eT As Double) As Double
        Dim K1 As Double, K2 As Double
        Dim ecu As Double = 0.003
        Dim B1 As Double = 0.85
        Dim Cs As Double, Ts As Double, Xpl As Double, X As Double
        Dim d As Double = S.Height - S.RSbot(0).CentreCoord
        Dim dp As Double = S.RStop(0).CentreCoord
        Dim Lead As Double
        Dim Es As Double = 29000
        Dim A3 As Double, A2 As Double, A1 As Double, A0 As Double
        Dim Found As Boolean = False
        Dim Pn As Double, Arm As Double
        Dim Tol As Double = 0.1
        ' β1 comes from CONC_B1 for unit system 1, replacing the 0.85 initial value.
        B1 = CONC_B1(S.ConcreteStrength, 1)
        Xpl = X_PLCentroid_Rect(S)
        ' Compression steel force at yield less the displaced concrete, 0.85·f'c × As'.
        Cs = S.RStop(0).SteelArea * (S.SteelYieldStrength - 0.85 * S.ConcreteStrength)
        ' Moment of the compression steel force about the load line, whose distance from the
        ' bottom bar is Xpl + e.
        Dim Mcs As Double = Cs * (d - dp - Xpl - e)
        K1 = 0.85 * S.ConcreteStrength * B1 * S.FlangeWidth
        K2 = Es * S.RSbot(0).SteelArea * ecu * (Xpl + e)
        ' Coefficients of A3·X³ + A2·X² + A1·X + A0 = 0. The concrete block, with arm d - Xpl - e
        ' - β1·X/2, gives the X³ and X² terms, and the elastic tension steel gives the terms in
        ' K2.
        A3 = -K1 * B1 / 2
        Arm = d - Xpl - e
        A2 = K1 * Arm
        A1 = Mcs - K2
        A0 = K2 * d
        ' Dividing by the leading coefficient makes the cubic monic before the bisection.
        Lead = A3
        A3 /= Lead
        A2 /= Lead
        A1 /= Lead
        A0 /= Lead
        ' Tolerance is at least 0.1 in the length unit. It grows for deep sections: d = 100 gives
        ' 0.2, while d = 17 stays at 0.1.
        Tol = Max(Tol, d / 500)
        ' Root search over 0 < X ≤ d. Found reports whether a root was bracketed.
        X = CUBIC_Bisect(0, d, Tol, A3, A2, A1, A0, Found)
        If Found Then
            ' Tension strain from the solved X. The steel stress Es·eT is not limited to yield
            ' here.
            eT = ecu * (d - X) / X
            Ts = S.RSbot(0).SteelArea * Es * eT
            Pn = 0.85 * S.ConcreteStrength * B1 * S.FlangeWidth * X + Cs - Ts
            Mn = Pn * e / 12
        Else
            ' Without a root the squash load is used and Mn follows from e·Pn/12.
            Pn = Pn_RegionI_RectConc(S)
            Mn = e * Pn / 12
        End If
        Return Pn
    End Function

    ''' <summary>
    ''' Tension-controlled capacity from a closed form in m = fy/(0.85·f'c), ρ and ρ'. e1 = Xpl + e
    ''' is the distance from the bottom bar to the load. Max with 0 keeps the square root real when
    ''' T2 + T3 is negative.
    ''' </summary>
    Public Function Pn_RegionIII_RectConc(ByRef S As ConcreteSection, ByRef e As Double, ByRef Mn As Double) As Double
        Dim m As Double, rho As Double, rhoP As Double, e1 As Double
        Dim d As Double = S.Height - S.RSbot(0).CentreCoord
        Dim dp As Double = S.RStop(0).CentreCoord
        Dim Xpl As Double = X_PLCentroid_Rect(S)
        m = S.SteelYieldStrength / (0.85 * S.ConcreteStrength)
        rho = S.RSbot(0).SteelArea / (S.FlangeWidth * d)
        rhoP = S.RStop(0).SteelArea / (S.FlangeWidth * d)
        e1 = Xpl + e
        Dim T1 As Double = rhoP * (m - 1) - rho * m + (1 - e1 / d)
        Dim T2 As Double = (1 - e1 / d) ^ 2
        Dim T3 As Double = 2 * (e1 / d * (rho * m - rhoP * m + rhoP) + rhoP * (m - 1) * (1 - dp / d))
        Dim Pn As Double = 0.85 * S.ConcreteStrength * S.FlangeWidth * d * (T1 + Sqrt(Max(T2 + T3, 0)))
        Mn = Pn * e / 12
        Return Pn
    End Function

    ''' <summary>
    ''' Design moment capacity at a given axial load Paxial1. With BotR True the bottom bars are in
    ''' tension. The routine steps the eccentricity until the nominal axial capacity falls to the
    ''' applied load, then takes 0.9 × Mn there. The result is returned in active units.
    ''' </summary>
    Public Function Mu_RectConc(ByRef S As ConcreteSection, ByVal Paxial1 As Double, ByVal BotR As Boolean,
                                ByRef MyU As Integer, ByRef PHI_M As Double) As Double
        Dim Mn As Double, Mu As Double
        Dim Pa As Double = Paxial1
        Dim Pnmax
        Dim PHI As Double = 0.9
        Dim PHI_B As Double = 0.9
        Dim Pi1 As Double, ecc As Double, de As Double, et As Double
        Dim SC As New ConcreteSection(0)
        Dim UC As UnitConversions.UnitConversion
        UC = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        Pa *= UC.PoissonRatio
        S.Copy(SC)
        SC.ModifyUnits(UC, False)
        ' Rounding the converted load to three decimals avoids noise deciding the Pa > Pnmax test.
        Pa = Round(Pa, 3)
        Try
            et = 0.005
            ' Zero eccentricity gives the concentric capacity (P0 capped). Pnmax is 0.9 times
            ' that, and a load above it returns Mu = 0.
            Pnmax = PHI * Pn_RectConc(SC, 0, Mn, et)
            If Pa > Pnmax Then
                Mu = 0
            Else
                If BotR Then
                    ' Tension or zero axial load is handled as pure flexure by Mn_Conc_Rect, which
                    ' already applies PHI_M.
                    If Pa <= 0 Then
                        Mu = Mn_Conc_Rect(SC, False, PHI_M, 1)
                        GoTo EndOfCalc
                    End If
                    ecc = 0
                    de = 0.1
                    Pi1 = CDbl(Pnmax)
                    ' Eccentricity grows by 0.1 in the length unit from 0 until Pn drops to Pa or
                    ' below. Mn is from the last evaluated step, i.e. the first eccentricity whose
                    ' Pn no longer exceeds Pa.
                    While Pa < Pi1
                        Pi1 = Pn_RectConc(SC, ecc, Mn, et)
                        ecc += de
                        ' Stops after 100 section heights so a load the section never reaches
                        ' cannot loop forever.
                        If ecc > 100 * S.Height Then Exit While
                    End While
                    Mu = PHI_B * Mn
                End If
                If Not BotR Then
                    If Pa <= 0 Then
                        Mu = Mn_Conc_Rect(SC, True, PHI_M, 1)
                    Else
                        Dim SR As New ConcreteSection(0)
                        SC.Copy(SR)
                        ' For top-tension bending, SR is a copy whose top group is replaced by the
                        ' bottom group before the same eccentricity search.
                        SR.RStop(0) = SC.RSbot(0)
                        ecc = 0
                        de = 0.1
                        Pi1 = CDbl(Pnmax)
                        While Pi1 > Pa
                            Pi1 = Pn_RectConc(SR, ecc, Mn, et)
                            ecc += de
                            If ecc > 100 * S.Height Then Exit While
                        End While
                        Mu = PHI_B * Mn
                    End If
                End If
            End If
EndOfCalc:
        Catch ex As Exception
        End Try
        ' The moment goes back from base to active units. Failures inside the Try leave Mu at
        ' whatever it held, 0 if never set.
        Mu *= 1 / UC.Moment
        Return Mu
    End Function

    Public Function F_Conc(ByVal et As Double, ByVal n As Integer) As Double
        Dim PHI As Double
        Select Case n
            Case 0
                If et <= 0.002 Then
                    PHI = 0.65
                ElseIf et > 0.002 And et < 0.005 Then
                    PHI = 0.48 + 83 * et
                ElseIf et >= 0.005 Then
                    PHI = 0.9
                End If
            Case 1
        End Select
        Return PHI
    End Function

    ''' <summary>
    ''' β1 is 0.85 up to f'c = 4 ksi and drops 0.05 per ksi above that, never below 0.65. For
    ''' example, f'c = 6 gives 0.75 and f'c = 9 gives 0.65.
    ''' </summary>
    Public Function CONC_B1(ByRef Fc As Double, ByVal MyU As Integer) As Double
        Dim B1 As Double
        Dim fcp As Double = Fc
        ' Outside unit system 1, f'c is rescaled by the DensityFactor ratio to ksi before the
        ' comparison.
        If MyU <> 1 Then fcp = fcp * UnitConvert(0).DensityFactor / UnitConvert(MyU - 1).DensityFactor
        If fcp <= 4 Then
            B1 = 0.85
        Else
            B1 = 0.85 - 0.05 * (fcp * 1000 - 4000) / 1000
            B1 = Max(B1, 0.65)
        End If
        Return B1
    End Function


    Public Function Concrete_Amin(ByVal nC As Integer, ByVal S As SectionModule.ConcreteSection) As Double

        ' Code 0 returns the larger of 3·√f'c/fy and 200/fy times S.Area, both in psi. The
        ' square-root term controls above about f'c = 4444 psi: at 4000 psi with fy = 60000,
        ' 0.00316 loses to 0.00333. Other codes return 0.
        Select Case nC
            Case 0  'ACI 318-08
                'Based on 318-05 Section: 10.5.1
                Dim a1 As Double = 3.0 * Sqrt(S.ConcreteStrength * 1000) * S.Area / (S.SteelYieldStrength * 1000)
                'Alternative approach: if one layer, As >= 1.6Bw*dstrand/fy
                Dim a2 As Double = 200 * S.Area / (1000.0 * S.SteelYieldStrength)

                Concrete_Amin = Max(a1, a2)
            Case 1  '318-14
            Case 2  'EC2

        End Select

    End Function
    ''' <summary>
    ''' Code 0 allows 6 % of S.Area. Other codes return 0.
    ''' </summary>
    Public Function Concrete_Asmax_Comp(ByVal nC As Integer, ByVal S As SectionModule.ConcreteSection) As Double

        Select Case nC
            Case 0 'ACI 318-08, 10.9.12
                Concrete_Asmax_Comp = 0.06 * S.Area
            Case 1  '318-14
        End Select
    End Function

    ''' <summary>
    ''' Returns the minimum shrinkage and temperature steel ratio and may set Smax. GFRP defers to
    ''' the GFRP design code. Steel under code 0 gives 0.002 for fy below 60 ksi, otherwise 0.108/fy
    ''' (the same as 0.0018·60/fy) with a floor of 0.0014. Codes other than 0 return 0.
    ''' </summary>
    Public Function ShrinkageReinforcementRatio(ByRef Icode As Integer, ByRef Fy As Double, ByRef Fc As Double,
                                                ByRef MyU As Integer, ByRef Smax As Double, ByRef IsGFRP As Boolean,
                                                ByRef M As MaterialLibrary.Laminate, ByRef Rs As Rebar,
                                                ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim UserFyLimit As Double = Fy

        Dim UC As UnitConversions.UnitConversion
        If IsGFRP Then
            ShrinkageReinforcementRatio = GFRP_DesignCode.MinShringageReinf(M, Rs, True, MyI)
            ' 18 is the spacing limit in the length unit of unit system 1, converted to the active
            ' system when needed.
            Smax = 18 'maximum allowed spacing of Shrinkage reinf in according with code
            If MyU <> 1 Then
                UC = ModMain.DetermineUnitConvertor(1, MyU)
                Smax *= UC.Dx
            End If
        Else
            Select Case Icode
                Case 0  'ACI 318-08,10.9.2 AND 2.8.4
                    If MyU <> 1 Then
                        ' Only the copy used for the 60 ksi comparison is converted to ksi. The
                        ' 0.108/Fy formula below uses Fy as passed.
                        UserFyLimit *= ModMain.DetermineUnitConvertor(MyU, 1).DensityFactor
                    End If
                    ' Below 60 ksi the ratio is 0.002 and Smax is not assigned, so the caller's
                    ' value stays.
                    If UserFyLimit < 60 Then
                        ShrinkageReinforcementRatio = 0.002
                    Else
                        ' For example, fy = 75 gives 0.00144, while fy = 80 gives 0.00135 and so
                        ' takes the 0.0014 floor.
                        ShrinkageReinforcementRatio = 0.108 / Fy
                        ShrinkageReinforcementRatio = Max(ShrinkageReinforcementRatio, 0.0014)
                        Smax = 18 'maximum allowed spacing of Shrinkage reinf in according with code
                        If MyU <> 1 Then
                            UC = ModMain.DetermineUnitConvertor(1, MyU)
                            Smax *= UC.Dx
                        End If
                    End If
                Case 1  '318-14
            End Select
        End If

    End Function

    ''' <summary>
    ''' Redesigns the bottom bars of a wall or slab. Every bar in the chosen range at every spacing
    ''' from Smin to Smax is checked, and the passing candidate with the least steel area is kept.
    ''' If none passes and IncreaseThickness is set, the section is thickened by DSslab and the
    ''' search repeats. Returns True when a layout was found or M is 0.
    ''' </summary>
    Public Function Redesign_WallSlab_Bottom(ByRef S As SectionModule.ConcreteSection,
                                             ByVal M As Double, ByVal P As Double,
                                             ByRef MyFS As Double, ByRef Lu As Double, ByRef R() As SlabDesign.Rebar, ByVal Smin As Double,
                                             ByVal Smax As Double, ByVal DS As Double, ByVal IncreaseThickness As Boolean,
                                             ByVal Dmax As Double, ByVal DSslab As Double, MyI As ProjectInfoHelper.ProjectInfo2,
                                             ByRef MCONC() As MaterialRoutines.Material)
        Dim i As Integer
        Dim Pu As Double
        Dim Mu As Double
        Dim Ratio As Double
        Dim RatioUC As Double
        Dim DmaxUC As Double
        Dim UC As UnitConversions.UnitConversion
        Dim AAmp As Double
        Dim Art As Double
        Dim DividedM As Double
        Dim SL_P As New SectionModule.ConcreteSection(0)

        Dim Smini As Double
        Dim FoundOption As Boolean = False
        Dim isOK() As Boolean
        Dim AsRequired() As Double
        Dim RatiosAchieved() As Double
        Dim lastIndex As Integer
        Dim p3cptemp() As Double
        Dim TempRebars() As Rebar
        Dim TempXR3cp() As Boolean
        Dim BestN As Integer
        Dim ConcIndex As Integer

        Dim PP As Double = P
        Dim N1 As Integer
        Dim N2 As Integer
        Dim AsMin As Double, AsMax As Double, W As Double
        Dim WTS As Double
        ' The flexural reduction factor always comes from the code of the first design section,
        ' whatever section is being redesigned.
        ConcIndex = MOD_3D_Project.DesignSections(0).ConcCodeIndex
        Try
            WTS = MCONC(S.ConcMatIndex).g
            ' A zero moment needs no redesign. S is left as is and the function reports success.
            If M = 0 Then
                FoundOption = True
                GoTo EndOfFunction
            End If
            'Allocate minimum amount of top Reinforcement
            N1 = 0

            N2 = R.GetUpperBound(0)

            ' If the current top bar is a "#" size, the search is limited to entries before the
            ' first name starting with "D", i.e. the leading US block.
            If S.RStop(0).Bar.Name.Substring(0, 1) = "#" Then
                lastIndex = N2
                For i = 0 To lastIndex
                    If R(i).Name.Substring(0, 1) = "D" Then
                        N2 = i - 1
                        Exit For
                    End If
                Next i
            End If

            ' If the current top bar name starts with "D", the search starts at the first "D"
            ' entry.
            If S.RStop(0).Bar.Name.Substring(0, 1) = "D" Then   'Stops at the first Horizontal block of Imperial USCS rebars
                lastIndex = N2
                For i = 0 To lastIndex
                    If R(i).Name.Substring(0, 1) = "D" Then
                        N1 = i
                        Exit For
                    End If
                Next i
            End If
            ' Unit system 1 runs directly on a copy. Other systems take the converted path further
            ' down.
            If MyI.UnitSystem = 1 Then
                S.Copy(SL_P)
ITERATE:        'Calc Largest moment, as steel amount is unknown yet
                AAmp = 0.0
                Art = SL_P.FlangeWidth / 12 'deflection   'Ratio to Obtain MOMENT
                DividedM = M * MyFS
                lastIndex = -1
                For Smini = Smin To Smax Step DS
                    ' Candidate steel per FlangeWidth is bar area × width/spacing. For width 12
                    ' with #5 at 6, 0.31 × 2 = 0.62 and Position2 = 2 bars.
                    For i = N1 To N2
                        SL_P.RSbot(0).Bar = R(i)
                        SL_P.RSbot(0).SteelArea = SL_P.RSbot(0).Bar.SteelArea * SL_P.FlangeWidth / Smini
                        SL_P.RSbot(0).Position2 = SL_P.FlangeWidth / Smini
                        lastIndex += 1
                        ' The result arrays grow by one per candidate. lastIndex restarts at -1 for
                        ' each thickness, so entries beyond it from an earlier pass are never read
                        ' by the selection loop.
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        ReDim Preserve TempXR3cp(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RSbot(0).Position2
                        TempRebars(lastIndex) = SL_P.RSbot(0).Bar
                        ' Spacing under 2.5 bar diameters is rejected. A #8 (1.0) therefore needs
                        ' at least 2.5.
                        If Smini < SL_P.RSbot(0).Bar.Diameter * 2.5 Then
                            isOK(lastIndex) = False
                        Else
                            ' Below the minimum steel the candidate is still evaluated but
                            ' flagged, and its ratio is judged against 4/3 of the demand moment.
                            AsMin = Concrete_Amin(0, SL_P)
                            If SL_P.RSbot(0).SteelArea < AsMin Then
                                TempXR3cp(lastIndex) = True
                            End If
                            ' The sum of top and bottom steel must not exceed 0.06 of the section
                            ' area.
                            AsMax = Concrete_Asmax_Comp(0, SL_P)
                            If SL_P.RSbot(0).SteelArea + SL_P.RStop(0).SteelArea > AsMax Then
                                isOK(lastIndex) = False
                            Else
                                Try
                                    ' Only ConcType.Simple sections are evaluated. Other types
                                    ' leave isOK at its fresh False value.
                                    If SL_P.Type <> ConcType.Simple Then
                                    Else
                                        ' With axial load the moment capacity comes from the
                                        ' eccentricity search and the axial capacity from
                                        ' Pu_RectSlab. Without axial load it is pure flexure, and
                                        ' Pu = 1 keeps the axial term at zero.
                                        If PP <> 0 Then
                                            Mu = Mu_RectConc(SL_P, PP * MyFS, True, 1, ConcreteCodes(ConcIndex).AllowBending)
                                            Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                        Else
                                            Mu = Mn_Conc_Rect(SL_P, False, ConcreteCodes(ConcIndex).AllowBending, 1)
                                            Pu = 1.0
                                        End If
                                        ' A candidate passes this stage only when its axial
                                        ' capacity has the same sign as the applied load.
                                        If PP >= 0 Then
                                            If Pu >= 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        Else
                                            If Pu < 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        End If
                                        'END OF HISTOGRAM OPTIONS
                                    End If
                                Catch EX As Exception
                                    Pu = 0
                                    isOK(lastIndex) = False
                                End Try
                                Try
                                    If TempXR3cp(lastIndex) = False Then
                                        ' Interaction ratio √((P·FS/Pu)² + (M·FS/Mu)²). For P = 0,
                                        ' M·FS = 20 and Mu = 25 the ratio is 0.8 and passes.
                                        ' Flagged minimum-steel candidates get 4/3 × 20/25 ≈ 1.07
                                        ' and fail.
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2)
                                    Else
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (4 * DividedM / (3 * Mu)) ^ 2)
                                    End If
                                Catch ex As Exception
                                    isOK(lastIndex) = False
                                    Ratio = 100000
                                End Try
                                AsRequired(lastIndex) = SL_P.RSbot(0).SteelArea
                                RatiosAchieved(lastIndex) = Ratio
                            End If
                        End If
                    Next i
                Next Smini
                ' Ratio is reused as the running minimum of steel area. Strict < keeps the first
                ' candidate among equal areas.
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RSbot(0).Bar = TempRebars(i)
                            SL_P.RSbot(0).SteelArea = AsRequired(i)
                            SL_P.RSbot(0).Position2 = p3cptemp(i)
                            FoundOption = True
                            Ratio = AsRequired(i)
                            BestN = i
                        End If
                    End If
                Next i
                ' Thickens and retries while Height < Dmax, so the last step may overshoot. Height
                ' 10, Dmax 12 and step 1.5 go 10 → 11.5 → 13.
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < Dmax Then
                        SL_P.Height = SL_P.Height + DSslab
                        GoTo ITERATE
                    End If
                End If

                'Check Design Options: TopHistogram
                If FoundOption Then
                    ' BestN indexes TempXR3cp from the final pass, telling the user when the
                    ' minimum-steel rule set the layout.
                    If TempXR3cp(BestN) = True Then MsgBox("Minimum reinforcement for 4/3 max moment Controls" & vbCrLf & _
                            "Minimum required bottom reinforcement.", vbOKOnly, MyProgName & ": Note")
                    SL_P.Copy(S)
                End If

            End If


            'STEP 1: Calc C  unit conversions
            If MyI.UnitSystem >= 2 Then
                ' Converts demands and a copy of S to base units. Thickness step and limit are
                ' divided by UC.Dx so the thickening loop works in the same units.
                UC = ModMain.DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))

                RatioUC = DSslab / UC.Dx
                DmaxUC = Dmax / UC.Dx
                PP *= UC.PoissonRatio
                M *= UC.Moment
                S.Copy(SL_P)
                SL_P.ModifyUnits(UC, False)

ITERATE2:        'Calc Largest moment, as steel amount is unknown yet
                W = W_Slab(SL_P, 1, MyI, WTS * UC.Gravity)
                DividedM = M * MyFS
                lastIndex = -1
                For Smini = Smin To Smax Step DS
                    For i = N1 To N2
                        SL_P.RSbot(0).Bar = R(i)
                        SL_P.RSbot(0).SteelArea = SL_P.RSbot(0).Bar.SteelArea * SL_P.FlangeWidth / Smini
                        SL_P.RSbot(0).Position2 = SL_P.FlangeWidth / Smini
                        lastIndex += 1
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RSbot(0).Position2
                        TempRebars(lastIndex) = SL_P.RSbot(0).Bar
                        If Smini < SL_P.RSbot(0).Bar.Diameter * 2.5 Then
                            isOK(lastIndex) = False
                        Else
                            ' In this branch steel below the minimum is rejected outright instead
                            ' of being flagged.
                            AsMin = Concrete_Amin(0, SL_P)
                            If SL_P.RSbot(0).SteelArea < AsMin Then
                                isOK(lastIndex) = False
                            Else
                                AsMax = Concrete_Asmax_Comp(0, SL_P)
                                If SL_P.RSbot(0).SteelArea + SL_P.RStop(0).SteelArea > AsMax Then
                                    isOK(lastIndex) = False
                                Else
                                    Try
                                        If SL_P.Type <> ConcType.Simple Then
                                        Else
                                            If PP <> 0 Then
                                                Mu = Mu_RectConc(SL_P, PP * MyFS, True, 1, ConcreteCodes(ConcIndex).AllowBending)
                                                Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                            Else
                                                Mu = Mn_Conc_Rect(SL_P, False, ConcreteCodes(ConcIndex).AllowBending, 1)
                                                Pu = 1.0
                                            End If
                                            If PP >= 0 Then
                                                ' Here the axial capacity must be strictly positive
                                                ' for a compression load.
                                                If Pu > 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                            Else
                                                If Pu < 0 Then
                                                    isOK(lastIndex) = True
                                                Else
                                                    isOK(lastIndex) = False
                                                End If
                                            End If
                                            'END OF HISTOGRAM OPTIONS
                                        End If
                                    Catch EX As Exception
                                        Pu = 0
                                        isOK(lastIndex) = False
                                    End Try
                                    Try
                                        Ratio = (PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2
                                        Ratio = Sqrt(Ratio)
                                    Catch ex As Exception
                                        isOK(lastIndex) = False
                                        Ratio = 100000
                                    End Try
                                    AsRequired(lastIndex) = SL_P.RSbot(0).SteelArea
                                    RatiosAchieved(lastIndex) = Ratio
                                End If
                            End If
                        End If
                    Next i
                Next Smini
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RSbot(0).Bar = TempRebars(i)
                            SL_P.RSbot(0).SteelArea = AsRequired(i)
                            SL_P.RSbot(0).Position2 = p3cptemp(i)
                            FoundOption = True
                            Ratio = AsRequired(i)
                        End If
                    End If
                Next i
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < DmaxUC Then
                        SL_P.Height += RatioUC
                        GoTo ITERATE2
                    End If
                End If

                ' The copy goes back to active units and then into S. This happens whether or not
                ' FoundOption became True.
                Try
                    UC = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                    SL_P.ModifyUnits(UC, False)
                Catch ex As Exception
                    MsgBox(ex.ToString, vbOKOnly, MyProgName & ": ERROR CONVERTING UNITS TEMP SLABS")
                End Try
                Try
                    SL_P.Copy(S)
                Catch ex As Exception
                    MsgBox(ex.ToString, vbOKOnly, MyProgName & ": ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                End Try
            End If
EndOfFunction:
        Catch ex As Exception
            MsgBox(ex.ToString, , MyProgName & ": REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try

        ' False means no candidate passed at any thickness tried, or an exception was reported by
        ' message box.
        Redesign_WallSlab_Bottom = FoundOption
    End Function

    ''' <summary>
    ''' Top-bar counterpart of Redesign_WallSlab_Bottom. Candidates are placed in RStop and checked
    ''' with top-tension capacity, and the chosen area and bar count are rounded to three decimals.
    ''' </summary>
    Public Function Redesign_WallSlab_Top(ByRef S As SectionModule.ConcreteSection,
                                          ByVal M As Double, ByVal P As Double,
                                          ByRef MyFS As Double, ByRef Lu As Double, ByRef R() As SlabDesign.Rebar, ByVal Smin As Double,
                                          ByVal Smax As Double, ByVal DS As Double, ByVal IncreaseThickness As Boolean,
                                          ByVal Dmax As Double, ByVal DSslab As Double, MyI As ProjectInfoHelper.ProjectInfo2,
                                          ByRef MCONC() As MaterialRoutines.Material)
        'This routine will make sure the section is capable of doing its job while subjected to moment. If not
        'it will increase reinforcement whenever possible. If it is not possible to increase
        'reinnforcement then minimum spacing is increased if it is increased section hight will be increased if not
        Dim i As Integer
        Dim Pu As Double
        Dim Mu As Double 'cb862
        Dim Ratio As Double
        Dim RatioUC As Double
        Dim DmaxUC As Double
        Dim UC As UnitConversions.UnitConversion
        Dim AAmp As Double
        Dim Art As Double
        Dim DividedM As Double
        Dim SL_P As New SectionModule.ConcreteSection(0)

        Dim Smini As Double
        Dim FoundOption As Boolean = False
        Dim isOK() As Boolean
        Dim AsRequired() As Double
        Dim RatiosAchieved() As Double
        Dim lastIndex As Integer
        Dim p3cptemp() As Double
        Dim TempRebars() As Rebar
        Dim TempXR3cp() As Boolean
        Dim BestN As Integer
        Dim ConcIndex As Integer

        Dim PP As Double
        Dim N1 As Integer
        Dim N2 As Integer
        Dim AsMin As Double, AsMax As Double, W As Double
        Dim WTS As Double
        ConcIndex = MOD_3D_Project.DesignSections(0).ConcCodeIndex
        Try
            WTS = MCONC(S.ConcMatIndex).g
            If M = 0 Then
                FoundOption = True
                GoTo EndOfFunction
            End If
            'Allocate minimum amount of top Reinforcement
            N1 = 0

            N2 = R.GetUpperBound(0)

            If S.RStop(0).Bar.Name.Substring(0, 1) = "#" Then
                lastIndex = N2
                For i = 0 To lastIndex
                    If R(i).Name.Substring(0, 1) = "D" Then
                        N2 = i - 1
                        Exit For
                    End If
                Next i
            End If

            If S.RStop(0).Bar.Name.Substring(0, 1) = "D" Then   'Stops at the first Horizontal block of Imperial USCS rebars
                lastIndex = N2
                For i = 0 To lastIndex
                    If R(i).Name.Substring(0, 1) = "D" Then
                        N1 = i
                        Exit For
                    End If
                Next i
            End If
            If MyI.UnitSystem = 1 Then
                S.Copy(SL_P)
ITERATE:        'Calc Largest moment, as steel amount is unknown yet
                AAmp = 0.0
                Art = SL_P.FlangeWidth / 12 'deflection   'Ratio to Obtain MOMENT
                DividedM = M * MyFS
                lastIndex = -1
                For Smini = Smin To Smax Step DS
                    For i = N1 To N2
                        ' Each candidate overwrites the top group only. The bottom group keeps the
                        ' section's existing bars throughout the search.
                        SL_P.RStop(0).Bar = R(i)
                        SL_P.RStop(0).SteelArea = SL_P.RStop(0).Bar.SteelArea * SL_P.FlangeWidth / Smini
                        SL_P.RStop(0).Position2 = SL_P.FlangeWidth / Smini
                        lastIndex += 1
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        ReDim Preserve TempXR3cp(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RStop(0).Position2
                        TempRebars(lastIndex) = SL_P.RStop(0).Bar
                        If Smini < SL_P.RStop(0).Bar.Diameter * 2.5 Then
                            isOK(lastIndex) = False
                        Else
                            AsMin = Concrete_Amin(0, SL_P)
                            If SL_P.RStop(0).SteelArea < AsMin Then
                                TempXR3cp(lastIndex) = True
                            End If
                            AsMax = Concrete_Asmax_Comp(0, SL_P)
                            If SL_P.RStop(0).SteelArea + SL_P.RStop(0).SteelArea > AsMax Then
                                isOK(lastIndex) = False
                            Else
                                Try
                                    If SL_P.Type <> ConcType.Simple Then
                                    Else
                                        If PP <> 0 Then
                                            ' BotR False and TopM True route the capacity calls to
                                            ' top-tension bending.
                                            Mu = Mu_RectConc(SL_P, PP * MyFS, False, 1, ConcreteCodes(ConcIndex).AllowBending)
                                            Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                        Else
                                            Mu = Mn_Conc_Rect(SL_P, True, ConcreteCodes(ConcIndex).AllowBending, 1)
                                            Pu = 1.0
                                        End If
                                        If PP >= 0 Then
                                            If Pu >= 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        Else
                                            If Pu < 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        End If
                                        'END OF HISTOGRAM OPTIONS
                                    End If
                                Catch EX As Exception
                                    Pu = 0
                                    isOK(lastIndex) = False
                                End Try
                                Try
                                    If TempXR3cp(lastIndex) = False Then
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2)
                                    Else
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (4 * DividedM / (3 * Mu)) ^ 2)
                                    End If
                                Catch ex As Exception
                                    isOK(lastIndex) = False
                                    Ratio = 100000
                                End Try
                                AsRequired(lastIndex) = SL_P.RStop(0).SteelArea
                                RatiosAchieved(lastIndex) = Ratio
                            End If
                        End If
                    Next i
                Next Smini
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RStop(0).Bar = TempRebars(i)
                            ' Rounding to three decimals is applied when a candidate is accepted,
                            ' so the stored area can differ from the compared AsRequired in the
                            ' fourth decimal.
                            SL_P.RStop(0).SteelArea = Round(AsRequired(i), 3)
                            SL_P.RStop(0).Position2 = Round(p3cptemp(i), 3)
                            FoundOption = True
                            Ratio = AsRequired(i)
                            BestN = i
                        End If
                    End If
                Next i
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < Dmax Then
                        SL_P.Height = SL_P.Height + DSslab
                        GoTo ITERATE
                    End If
                End If

                'Check Design Options: TopHistogram
                If FoundOption Then
                    ' The note names top reinforcement because the candidate flagged below minimum
                    ' steel is the top group.
                    If TempXR3cp(BestN) = True Then MsgBox("Minimum reinforcement for 4/3 max moment Controls" & vbCrLf & _
                            "Minimum required top reinforcement.", vbOKOnly, MyProgName & ": Note")
                    SL_P.Copy(S)
                End If
                ' Jumps past the converted-units branch, which applies only to unit systems 2 and
                ' above.
                GoTo EndOfFunction

            ElseIf MyI.UnitSystem >= 2 Then

                'STEP 1: Calc C  unit conversions
                UC = ModMain.DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                Dim TMyI As ProjectInfoHelper.ProjectInfo2
                ResetProjectInfo(TMyI, 1)
                RatioUC = DSslab / UC.Dx
                DmaxUC = Dmax / UC.Dx
                PP *= UC.PoissonRatio
                M *= UC.Moment
                S.Copy(SL_P)
                SL_P.ModifyUnits(UC, False)

ITERATE2:       W = W_Slab(SL_P, 1, MyI, WTS * UC.Gravity)
                DividedM = M * MyFS
                lastIndex = -1
                For Smini = Smin To Smax Step DS
                    For i = N1 To N2
                        SL_P.RStop(0).Bar = R(i)
                        SL_P.RStop(0).SteelArea = SL_P.RStop(0).Bar.SteelArea * SL_P.FlangeWidth / Smini
                        SL_P.RStop(0).Position2 = SL_P.FlangeWidth / Smini
                        lastIndex += 1
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RStop(0).Position2
                        TempRebars(lastIndex) = SL_P.RStop(0).Bar
                        AsMin = Concrete_Amin(0, SL_P)
                        If SL_P.RStop(0).SteelArea < AsMin Then
                            isOK(lastIndex) = False
                        Else
                            AsMax = Concrete_Asmax_Comp(0, SL_P)
                            If SL_P.RStop(0).SteelArea + SL_P.RStop(0).SteelArea > AsMax Then
                                isOK(lastIndex) = False
                            Else
                                Try
                                    If SL_P.Type <> ConcType.Simple Then
                                    Else
                                        If PP <> 0 Then
                                            Mu = Mu_RectConc(SL_P, PP * MyFS, False, 1, ConcreteCodes(ConcIndex).AllowBending)
                                            Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                        Else
                                            Mu = Mn_Conc_Rect(SL_P, True, ConcreteCodes(ConcIndex).AllowBending, 1)
                                            Pu = 1.0
                                        End If
                                        If PP >= 0 Then
                                            If Pu > 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        Else
                                            If Pu < 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        End If
                                        'END OF HISTOGRAM OPTIONS
                                    End If
                                Catch EX As Exception
                                    Pu = 0 'either Mu or Pu was 0
                                    isOK(lastIndex) = False
                                End Try
                                Try
                                    Ratio = (PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2
                                    Ratio = Sqrt(Ratio)
                                Catch ex As Exception
                                    isOK(lastIndex) = False
                                    Ratio = 100000.0
                                End Try
                                AsRequired(lastIndex) = SL_P.RStop(0).SteelArea
                                RatiosAchieved(lastIndex) = Ratio
                            End If
                        End If
                    Next i
                Next Smini
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RStop(0).Bar = TempRebars(i)
                            SL_P.RStop(0).SteelArea = Round(AsRequired(i), 3)
                            SL_P.RStop(0).Position2 = Round(p3cptemp(i), 3)
                            FoundOption = True
                            Ratio = AsRequired(i)
                        End If
                    End If
                Next i
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < DmaxUC Then
                        SL_P.Height += RatioUC
                        GoTo ITERATE2
                    End If
                End If

                Try
                    UC = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                    SL_P.ModifyUnits(UC, False)
                Catch EX As Exception
                    MsgBox(EX.ToString, vbOKOnly, MyProgName & ": ERROR CONVERTING UNITS TEMP SLABS")
                End Try
                Try
                    SL_P.Copy(S)
                Catch EX As Exception
                    MsgBox(EX.ToString, vbOKOnly, MyProgName & ": ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                End Try
            End If
EndOfFunction:
        Catch EX As Exception
            MsgBox(EX.ToString, , MyProgName & ": REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try

        Redesign_WallSlab_Top = FoundOption
    End Function

    ''' <summary>
    ''' Redesigns the bar ring of a circular column. The count around the ring follows from each
    ''' spacing, the section is checked with the circular capacity routines, the lightest passing
    ''' layout is kept, and the diameter (and with it Area) grows when nothing passes and
    ''' IncreaseThickness is set.
    ''' </summary>
    Public Function Redesign_WallSlab_CIRcolTop(ByRef S As SectionModule.ConcreteSection,
                                          ByVal M As Double, ByVal P As Double,
                                          ByRef MyFS As Double, ByRef Lu As Double, ByRef R() As SlabDesign.Rebar, ByVal Smin As Double,
                                          ByVal Smax As Double, ByVal DS As Double, ByVal IncreaseThickness As Boolean,
                                          ByVal Dmax As Double, ByVal DSslab As Double, MyI As ProjectInfoHelper.ProjectInfo2,
                                          ByRef MCONC() As MaterialRoutines.Material,
                                          ByRef MREB() As MaterialRoutines.Material)
        'This routine will make sure the section is capable of doing its job while subjected to moment. If not
        'it will increase reinforcement whenever possible. If it is not possible to increase
        'reinnforcement then minimum spacing is increased if it is increased section hight will be increased if not
        Dim i As Integer
        Dim Pu As Double
        Dim Mu As Double 'cb862
        Dim Ratio As Double
        Dim RatioUC As Double
        Dim DmaxUC As Double
        Dim UC As UnitConversions.UnitConversion
        Dim AAmp As Double
        Dim Art As Double
        Dim DividedM As Double
        Dim SL_P As New SectionModule.ConcreteSection(0)
        Dim Smini As Double
        Dim FoundOption As Boolean = False
        Dim isOK() As Boolean
        Dim AsRequired() As Double
        Dim RatiosAchieved() As Double
        Dim lastIndex As Integer
        Dim p3cptemp() As Double
        Dim TempRebars() As Rebar
        Dim TempXR3cp() As Boolean
        Dim BestN As Integer

        Dim PP As Double = P
        Dim N1 As Integer
        Dim N2 As Integer
        Dim lastBarIndex As Double
        Dim asreq As Double
        Dim AsMin As Double, AsMax As Double, W As Double
        Dim WTS As Double
        Dim Mi As Integer
        Dim Eprd As Double
        Mi = MyI.UnitSystem
        N1 = 0
        N2 = R.GetUpperBound(0)
        'Determine reinforcement index
        WTS = MCONC(S.ConcMatIndex).g
        ' E of the rebar material is passed on to CIRCOL_Mult for the steel strain calculation.
        Eprd = MREB(S.RebarMatIndex).E
        ' The same "#" and "D" prefix rules as the wall routines limit which part of R is
        ' searched.
        If S.RStop(0).Bar.Name.Substring(0, 1) = "#" Then
            lastBarIndex = N2
            For i = 0 To lastBarIndex
                If R(i).Name.Substring(0, 1) = "D" Then
                    N2 = i - 1
                    Exit For
                End If
            Next i
        End If
        If S.RStop(0).Bar.Name.Substring(0, 1) = "D" Then   'Stops at the first Horizontal block of Imperial USCS rebars
            lastBarIndex = N2
            For i = 0 To lastBarIndex
                If R(i).Name.Substring(0, 1) = "D" Then
                    N1 = i
                    Exit For
                End If
            Next i
        End If
        Try
            ' M = 0 counts as success without changing S.
            If M = 0 Then
                FoundOption = True
            ElseIf MyI.UnitSystem = 1 Then
                S.Copy(SL_P)
ITERATE:        'Calc Largest moment, as steel amount is unknown yet
                AAmp = 0.0
                Art = SL_P.FlangeWidth / 12 'deflection   'Ratio to Obtain MOMENT
                DividedM = M * MyFS
                ' Circumference of the bar circle, π × (H - 2 × cover). For H = 24 and cover 3
                ' this is π × 18 ≈ 56.55.
                asreq = ((SL_P.Height - 2 * SL_P.RStop(0).CentreCoord) * PI)
                lastIndex = -1
                'Examine moment for discrete rebar selections
                For Smini = Smin To Smax Step DS
                    For i = N1 To N2
                        SL_P.RStop(0).Bar = R(i)
                        ' Bar count is that circumference over the spacing, rounded. 56.55/6 =
                        ' 9.42 gives 9 bars, and #8 bars then give 9 × 0.79 = 7.11.
                        SL_P.RStop(0).Position2 = Round(asreq / Smini, 0)
                        SL_P.RStop(0).SteelArea = SL_P.RStop(0).Bar.SteelArea * SL_P.RStop(0).Position2
                        ' Bottom steel is zeroed so that only the ring counts in the minimum and
                        ' maximum steel checks and in the shear routines.
                        SL_P.RSbot(0).SteelArea = 0
                        lastIndex += 1
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        ReDim Preserve TempXR3cp(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RStop(0).Position2
                        TempRebars(lastIndex) = SL_P.RStop(0).Bar
                        ' Spacing under 2.5 bar diameters is rejected before any capacity is
                        ' computed.
                        If Smini < SL_P.RStop(0).Bar.Diameter * 2.5 Then   'Most common aggregate
                            isOK(lastIndex) = False
                        Else
                            AsMin = Concrete_Amin(0, SL_P)
                            If SL_P.RStop(0).SteelArea < AsMin Then
                                TempXR3cp(lastIndex) = True
                            End If
                            AsMax = Concrete_Asmax_Comp(0, SL_P)
                            If SL_P.RStop(0).SteelArea > AsMax Then
                                isOK(lastIndex) = False
                            Else
                                Try
                                    ' Only ConcType.CircCol sections get a capacity check in this
                                    ' branch. Any other type leaves isOK False.
                                    If SL_P.Type <> ConcType.CircCol Then
                                    Else
                                        If PP <> 0 Then
                                            Mu = CIRCOL_Mult(SL_P, Mi, PP, SL_P.IsSpiral, SL_P.SteelYieldStrength, SL_P.ShearRebar.SteelArea, Eprd, MyI)
                                            Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                        Else
                                            Mu = CIRCOL_Mult(SL_P, Mi, P, SL_P.IsSpiral, SL_P.SteelYieldStrength, SL_P.ShearRebar.SteelArea, Eprd, MyI)
                                            Pu = 1.0
                                        End If
                                        If PP >= 0 Then
                                            If Pu >= 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        Else
                                            If Pu < 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                        End If
                                        'END OF HISTOGRAM OPTIONS
                                    End If
                                Catch EX As Exception
                                    Pu = 0
                                    isOK(lastIndex) = False
                                End Try
                                Try
                                    If TempXR3cp(lastIndex) = False Then
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2)
                                    Else
                                        Ratio = Sqrt((PP * MyFS / Pu) ^ 2 + (4 * DividedM / (3 * Mu)) ^ 2)
                                    End If
                                    ' When both ratio terms are zero the ratio is forced to 10, so
                                    ' a zero result is never read as a pass.
                                    If Ratio = 0 And DividedM = 0 Then Ratio = 10
                                Catch EX As Exception
                                    isOK(lastIndex) = False
                                    Ratio = 100000
                                End Try
                                AsRequired(lastIndex) = SL_P.RStop(0).SteelArea
                                RatiosAchieved(lastIndex) = Ratio
                            End If
                        End If
                    Next i
                Next Smini
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RStop(0).Bar = TempRebars(i)
                            SL_P.RStop(0).SteelArea = Round(AsRequired(i), 3)
                            SL_P.RStop(0).Position2 = Round(p3cptemp(i), 3)
                            FoundOption = True
                            Ratio = AsRequired(i)
                            BestN = i
                        End If
                    End If
                Next i
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < Dmax Then
                        SL_P.Height = SL_P.Height + DSslab
                        ' Area is recomputed with the diameter so that the 6 % maximum and the
                        ' minimum steel checks follow the new size.
                        SL_P.Area = PI * SL_P.Height ^ 2 / 4
                        GoTo ITERATE
                    End If
                End If

                'Check Design Options: TopHistogram
                If FoundOption Then
                    If TempXR3cp(BestN) = True Then MsgBox("Minimum reinforcement for 4/3 max moment Controls" & vbCrLf & _
                            "Minimum required top reinforcement.", vbOKOnly, MyProgName & ": Note")
                    SL_P.Copy(S)
                End If
                GoTo EndOfFunction

            ElseIf MyI.UnitSystem >= 2 Then

                'STEP 1: Calc C  unit conversions
                UC = ModMain.DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                Dim TMyI As ProjectInfoHelper.ProjectInfo2
                ResetProjectInfo(TMyI, 1)
                RatioUC = DSslab / UC.D
                DmaxUC = Dmax / UC.D
                PP *= UC.PoissonRatio
                M *= UC.Moment
                S.Copy(SL_P)
                SL_P.ModifyUnits(UC, False)

ITERATE_II:     W = W_Slab(SL_P, 1, MyI, WTS * UC.Gravity)
                DividedM = M * MyFS
                ' The ring circumference is recomputed on every pass, because thickening changes
                ' Height while cover stays the same.
                asreq = (SL_P.Height - 2 * SL_P.RStop(0).CentreCoord) * PI
                lastIndex = -1
                For Smini = Smin To Smax Step DS
                    For i = N1 To N2
                        SL_P.RStop(0).Bar = R(i)
                        SL_P.RStop(0).Position2 = Round(asreq / Smini, 0)
                        'Smini is actually distance between rebars
                        SL_P.RStop(0).SteelArea = SL_P.RStop(0).Bar.SteelArea * SL_P.RStop(0).Position2
                        'Amount will be determined at the end
                        SL_P.RSbot(0).SteelArea = 0
                        lastIndex += 1
                        ReDim Preserve AsRequired(lastIndex)
                        ReDim Preserve isOK(lastIndex)
                        ReDim Preserve RatiosAchieved(lastIndex)
                        ReDim Preserve p3cptemp(lastIndex)
                        ReDim Preserve TempRebars(lastIndex)
                        p3cptemp(lastIndex) = SL_P.RStop(0).Position2
                        TempRebars(lastIndex) = SL_P.RStop(0).Bar
                        AsMin = Concrete_Amin(0, SL_P)
                        If SL_P.RStop(0).SteelArea < AsMin Then
                            isOK(lastIndex) = False
                        Else
                            AsMax = Concrete_Asmax_Comp(0, SL_P)
                            If SL_P.RStop(0).SteelArea > AsMax Then
                                isOK(lastIndex) = False
                            Else
                                Try
                                    If PP <> 0 Then
                                        Mu = CIRCOL_Mult(SL_P, Mi, PP, SL_P.IsSpiral, SL_P.SteelYieldStrength, SL_P.ShearRebar.SteelArea, Eprd, TMyI)
                                        Pu = Pu_RectSlab(SL_P, DividedM, PP * MyFS, Mu, 1)
                                    Else
                                        Mu = CIRCOL_Mult(SL_P, Mi, P, SL_P.IsSpiral, SL_P.SteelYieldStrength, SL_P.ShearRebar.SteelArea, Eprd, TMyI)
                                        Pu = 1.0
                                    End If
                                    If PP >= 0 Then
                                        If Pu > 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                    Else
                                        If Pu < 0 Then isOK(lastIndex) = True Else isOK(lastIndex) = False
                                    End If
                                    'END OF HISTOGRAM OPTIONS
                                Catch EX As Exception
                                    Pu = 0
                                    isOK(lastIndex) = False
                                End Try
                                Try
                                    Ratio = (PP * MyFS / Pu) ^ 2 + (DividedM / Mu) ^ 2
                                    Ratio = Sqrt(Ratio)
                                Catch EX As Exception
                                    isOK(lastIndex) = False
                                    Ratio = 100000.0
                                End Try
                                AsRequired(lastIndex) = SL_P.RStop(0).SteelArea
                                RatiosAchieved(lastIndex) = Ratio

                            End If
                        End If
                    Next i
                Next Smini
                Ratio = 1000000.0!
                For i = 0 To lastIndex
                    If isOK(i) And RatiosAchieved(i) <= 1.0# Then
                        If AsRequired(i) < Ratio Then
                            SL_P.RStop(0).Bar = TempRebars(i)
                            SL_P.RStop(0).SteelArea = Round(AsRequired(i), 3)
                            SL_P.RStop(0).Position2 = Round(p3cptemp(i), 3)
                            FoundOption = True
                            Ratio = AsRequired(i)
                        End If
                    End If
                Next i
                If FoundOption = False And IncreaseThickness Then
                    If SL_P.Height < DmaxUC Then
                        SL_P.Height += RatioUC
                        SL_P.Area = PI * SL_P.Height ^ 2 / 4
                        GoTo ITERATE_II
                    End If
                End If

                Try
                    UC = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                    SL_P.ModifyUnits(UC, False)
                Catch EX As Exception
                    MsgBox(EX.ToString, vbOKOnly, MyProgName & ": ERROR CONVERTING UNITS TEMP SLABS")
                End Try
                Try
                    SL_P.Copy(S)
                Catch EX As Exception
                    MsgBox(EX.ToString, vbOKOnly, MyProgName & ": ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                End Try
            End If
EndOfFunction:
        Catch EX As Exception
            MsgBox(EX.ToString, , MyProgName & ": REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try

        Redesign_WallSlab_CIRcolTop = FoundOption
    End Function

    ''' <summary>
    ''' Draws a rectangular section centred at (Xo, Yo), optionally rotated by THETA degrees. Local
    ''' x runs along Height, top face negative, and local y along FlangeWidth. Shear legs are drawn
    ''' as lines across the depth, and each bar group as Position2 dots spread across the width.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef g As Drawing.Graphics, ByRef S As SectionModule.ConcreteSection,
                                ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double,
                                ByRef Fcolor As Drawing.Color)
        Dim x2 As Integer, y2 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim RR As Integer
        Dim X(3) As Integer
        Dim Y(3) As Integer
        Dim SHINE As Double
        Dim nBarH As Double
        Dim DISHR As Double
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        Dim PEN As New Drawing.Pen(System.Drawing.Color.Black)
        Dim grp As New Drawing2D.GraphicsPath

        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then
            Lp = MOD_3D_Project.GeneralInfo.ConvLD
        End If

        SHINE = SCL / Lp

        Dim THETAR As Double, XX2(3) As Double, YY2(3) As Double

        ' Corner order is (-H/2, -B/2), (H/2, -B/2), (H/2, B/2), (-H/2, B/2). Joined in sequence
        ' this closes the rectangle.
        XX2(0) = -0.5 * S.Height
        XX2(1) = 0.5 * S.Height
        XX2(2) = XX2(1)
        XX2(3) = XX2(0)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = YY2(0)
        YY2(2) = 0.5 * S.FlangeWidth
        YY2(3) = YY2(2)

        ' Rotation is about the local origin before scaling and offset, so the section turns about
        ' its own centre.
        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0!
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCL
        Y(i) = Yo + YY2(i) * SCL
        X1 = S.FlangeWidth * SCL
        Y1 = S.Height * SCL
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 3
            X(i) = Xo + XX2(i) * SCL
            Y(i) = Yo + YY2(i) * SCL
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))
        g.FillPath(BRUSH, grp)
        g.DrawPath(PEN, grp)

        'Then reinforcement
        If S.ShearSpacingHorizontal > 0.0# And S.ShearRebar.SteelArea > 0.0# Then
            ' Shear legs are drawn only when their spacing exceeds three leg diameters and the pen
            ' would be at least one pixel wide.
            If S.ShearSpacingHorizontal > 3.0# * S.ShearRebar.Diameter Then
                RR = S.ShearRebar.Diameter * SCL
                If RR > 0 Then
                    PEN.Color = System.Drawing.Color.DarkGray
                    PEN.Width = RR
                    DISHR = S.ShearSpacingHorizontal
                    ' Leg positions start half a spacing in from the +y edge, offset by half a leg
                    ' diameter, and step by the spacing until past the -y edge.
                    nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR + S.ShearRebar.Diameter / 2
                    X1 = Xo - SCL * (0.5 * S.Height - S.RStop(0).CentreCoord)
                    x2 = Xo + SCL * (0.5 * S.Height - S.RSbot(0).CentreCoord)
                    While nBarH > -0.5 * S.FlangeWidth
                        Y1 = Yo + SCL * nBarH
                        XX2(0) = -(0.5 * S.Height - S.RStop(0).CentreCoord)
                        YY2(0) = nBarH
                        y2 = Yo + nBarH * SCL
                        XX2(1) = 0.5 * S.Height - S.RSbot(0).CentreCoord
                        YY2(1) = nBarH
                        If THETA <> 0 Then
                            Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                            x2 = Xo + XX2(0) * SCL
                            Y1 = Yo + YY2(0) * SCL
                            Rotate_Coordinates(XX2(1), YY2(1), 0, 0, THETAR)
                            X1 = Xo + XX2(1) * SCL
                            y2 = Yo + YY2(1) * SCL
                        End If
                        g.DrawLine(PEN, x2, Y1, X1, y2)
                        nBarH += -DISHR
                    End While
                End If
            End If
        End If

        'FIRST STEEL BARS
        For i = 0 To S.RStop.GetUpperBound(0)
            ' Position2 is the number of bars across FlangeWidth, so the spacing is width/count
            ' with the first bar half a spacing from the edge. Width 12 with 2 bars gives dots at
            ' y = 3 and -3. Counts of 200 or more are not drawn.
            If S.RStop(i).Position2 > 0.0# And S.FlangeWidth > 0.0# And S.RStop(i).Position2 < 200 Then
                DISHR = S.FlangeWidth / S.RStop(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR
                ' Top bars sit at x = -(H/2 - cover), bottom bars at +(H/2 - cover).
                x2 = Xo - SCL * (0.5 * S.Height - S.RStop(i).CentreCoord)
                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCL * nBarH
                    XX2(0) = -(0.5 * S.Height - S.RStop(i).CentreCoord)
                    YY2(0) = nBarH
                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        x2 = Xo + XX2(0) * SCL
                        y2 = Yo + YY2(0) * SCL
                    End If
                    Draw_Rebar(g, S.RStop(i).Bar, x2, y2, SCL, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

        'NOW DO FOR SEL BOTTOM REINFORCEMENT
        For i = 0 To S.RSbot.GetUpperBound(0)
            If S.RSbot(i).Position2 > 0.0# And S.FlangeWidth > 0.0# And S.RSbot(i).Position2 < 200 Then
                DISHR = S.FlangeWidth / S.RSbot(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR

                X1 = Xo + SCL * (0.5 * S.Height - S.RSbot(i).CentreCoord)

                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCL * nBarH
                    XX2(0) = 0.5 * S.Height - S.RSbot(i).CentreCoord
                    YY2(0) = nBarH

                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        X1 = Xo + XX2(0) * SCL
                        y2 = Yo + YY2(0) * SCL
                    End If
                    Draw_Rebar(g, S.RSbot(i).Bar, X1, y2, SCL, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same rectangle and bar-dot drawing as the other Draw_SlabSection, with a separate outline
    ''' colour and optional dashed outline. This overload draws no shear legs and has no 200-bar
    ''' cap.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef g As Drawing.Graphics, ByRef S As SectionModule.ConcreteSection,
                                ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double,
                                ByRef Fcolor As Drawing.Color, ByRef Lcolor As Drawing.Color, ByRef UseDashB As Boolean)
        Dim x2 As Integer, y2 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(3) As Integer
        Dim Y(3) As Integer
        Dim SHINE As Double
        Dim nBarH As Double
        Dim DISHR As Double
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        Dim PEN As New Drawing.Pen(Lcolor)
        If UseDashB Then PEN.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Dim grp As New Drawing2D.GraphicsPath
        Dim THETAR As Double, XX2(3) As Double, YY2(3) As Double

        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then
            Lp = MOD_3D_Project.GeneralInfo.ConvLD
        End If

        SHINE = SCL / Lp

        XX2(0) = -0.5 * S.Height
        XX2(1) = 0.5 * S.Height
        XX2(2) = XX2(1)
        XX2(3) = XX2(0)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = YY2(0)
        YY2(2) = 0.5 * S.FlangeWidth
        YY2(3) = YY2(2)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0!
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCL
        Y(i) = Yo + YY2(i) * SCL
        X1 = S.FlangeWidth * SCL
        Y1 = S.Height * SCL
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 3
            X(i) = Xo + XX2(i) * SCL
            Y(i) = Yo + YY2(i) * SCL
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))
        g.FillPath(BRUSH, grp)
        g.DrawPath(PEN, grp)

        'FIRST STEEL BARS
        For i = 0 To S.RStop.GetUpperBound(0)
            If S.RStop(i).Position2 > 0.0# And S.FlangeWidth > 0.0# Then
                DISHR = S.FlangeWidth / S.RStop(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR

                x2 = Xo - SCL * (0.5 * S.Height - S.RStop(i).CentreCoord)
                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCL * nBarH
                    XX2(0) = -(0.5 * S.Height - S.RStop(i).CentreCoord)
                    YY2(0) = nBarH
                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        x2 = Xo + XX2(0) * SCL
                        y2 = Yo + YY2(0) * SCL
                    End If
                    Draw_Rebar(g, S.RStop(i).Bar, x2, y2, SCL, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

        'NOW DO FOR SEL BOTTOM REINFORCEMENT
        For i = 0 To S.RSbot.GetUpperBound(0)
            If S.RSbot(i).Position2 > 0.0# And S.FlangeWidth > 0.0# Then
                DISHR = S.FlangeWidth / S.RSbot(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR

                X1 = Xo + SCL * (0.5 * S.Height - S.RSbot(i).CentreCoord)

                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCL * nBarH
                    XX2(0) = 0.5 * S.Height - S.RSbot(i).CentreCoord
                    YY2(0) = nBarH

                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        X1 = Xo + XX2(0) * SCL
                        y2 = Yo + YY2(0) * SCL
                    End If
                    Draw_Rebar(g, S.RSbot(i).Bar, X1, y2, SCL, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same drawing as Draw_SlabSection with independent horizontal and vertical scales. Rotation
    ''' happens before the two scales are applied, and bar dots are sized with SCLX.
    ''' </summary>
    Public Sub Draw_SlabSectionDistortedScale(ByRef g As Drawing.Graphics, ByRef S As SectionModule.ConcreteSection,
                                ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLX As Double, ByRef SCLY As Double,
                                ByRef Fcolor As Drawing.Color, ByRef Lcolor As Drawing.Color, ByRef UseDashB As Boolean)
        Dim x2 As Integer, y2 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(3) As Integer
        Dim Y(3) As Integer
        Dim SHINE As Double
        Dim nBarH As Double
        Dim DISHR As Double
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        Dim PEN As New Drawing.Pen(Lcolor)
        If UseDashB Then PEN.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Dim grp As New Drawing2D.GraphicsPath
        Dim THETAR As Double, XX2(3) As Double, YY2(3) As Double

        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then
            Lp = MOD_3D_Project.GeneralInfo.ConvLD
        End If

        SHINE = SCLX / Lp

        XX2(0) = -0.5 * S.Height
        XX2(1) = 0.5 * S.Height
        XX2(2) = XX2(1)
        XX2(3) = XX2(0)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = YY2(0)
        YY2(2) = 0.5 * S.FlangeWidth
        YY2(3) = YY2(2)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0!
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCLX
        Y(i) = Yo + YY2(i) * SCLY
        X1 = S.FlangeWidth * SCLX
        Y1 = S.Height * SCLY
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 3
            X(i) = Xo + XX2(i) * SCLX
            Y(i) = Yo + YY2(i) * SCLY
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))
        g.FillPath(BRUSH, grp)
        g.DrawPath(PEN, grp)

        'FIRST STEEL BARS
        For i = 0 To S.RStop.GetUpperBound(0)
            If S.RStop(i).Position2 > 0.0# And S.FlangeWidth > 0.0# Then
                DISHR = S.FlangeWidth / S.RStop(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR

                x2 = Xo - SCLX * (0.5 * S.Height - S.RStop(i).CentreCoord)
                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCLY * nBarH
                    XX2(0) = -(0.5 * S.Height - S.RStop(i).CentreCoord)
                    YY2(0) = nBarH
                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        x2 = Xo + XX2(0) * SCLX
                        y2 = Yo + YY2(0) * SCLY
                    End If
                    Draw_Rebar(g, S.RStop(i).Bar, x2, y2, SCLX, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

        'NOW DO FOR SEL BOTTOM REINFORCEMENT
        For i = 0 To S.RSbot.GetUpperBound(0)
            If S.RSbot(i).Position2 > 0.0# And S.FlangeWidth > 0.0# Then
                DISHR = S.FlangeWidth / S.RSbot(i).Position2
                nBarH = 0.5 * S.FlangeWidth - 0.5 * DISHR

                X1 = Xo + SCLX * (0.5 * S.Height - S.RSbot(i).CentreCoord)

                While nBarH > -0.5 * S.FlangeWidth
                    y2 = Yo + SCLY * nBarH
                    XX2(0) = 0.5 * S.Height - S.RSbot(i).CentreCoord
                    YY2(0) = nBarH

                    If THETA <> 0 Then
                        Rotate_Coordinates(XX2(0), YY2(0), 0, 0, THETAR)
                        X1 = Xo + XX2(0) * SCLX
                        y2 = Yo + YY2(0) * SCLY
                    End If
                    Draw_Rebar(g, S.RSbot(i).Bar, X1, y2, SCLX, System.Drawing.Color.Black)
                    nBarH += -DISHR
                End While
            End If
        Next

    End Sub
    ''' <summary>
    ''' Draws a T section with the flange on the top (negative x) side: flange FlangeWidth wide and
    ''' FlangeThickness deep, web WebThickness wide. Top groups are spread across the flange and
    ''' bottom groups across the web, followed by the optional inner flange, second web layer and
    ''' side bars.
    ''' </summary>
    Public Sub Draw_TSlabSection(ByRef g As Drawing.Graphics, ByRef S As SectionModule.ConcreteSection,
                                ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double,
                                ByRef Fcolor As Drawing.Color)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(7) As Integer
        Dim Y(7) As Integer
        Dim SHINE As Double
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        Dim PEN As New Drawing.Pen(System.Drawing.Color.Black)
        Dim grp As New Drawing2D.GraphicsPath
        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then
            Lp = MOD_3D_Project.GeneralInfo.ConvLD
        End If

        SHINE = SCL / Lp
        Dim THETAR As Double, XX2(7) As Double, YY2(7) As Double

        ' Eight outline points go from the flange's outer edge round the web and back: (-H/2,
        ' -B/2), (-H/2, B/2), (-H/2 + tf, B/2), (-H/2 + tf, bw/2), (H/2, bw/2), (H/2, -bw/2),
        ' (-H/2 + tf, -bw/2), (-H/2 + tf, -B/2).
        XX2(0) = -0.5 * S.Height
        XX2(1) = XX2(0)
        XX2(2) = XX2(1) + S.FlangeThickness
        XX2(3) = XX2(2)
        XX2(4) = 0.5 * S.Height
        XX2(5) = XX2(4)
        XX2(6) = XX2(3)
        XX2(7) = XX2(3)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = 0.5 * S.FlangeWidth
        YY2(2) = YY2(1)
        YY2(3) = 0.5 * S.WebThickness
        YY2(4) = YY2(3)
        YY2(5) = -0.5 * S.WebThickness
        YY2(6) = YY2(5)
        YY2(7) = YY2(0)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0!
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCL
        Y(i) = Yo + YY2(i) * SCL
        X1 = S.FlangeWidth * SCL
        Y1 = S.Height * SCL
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 7
            X(i) = Xo + XX2(i) * SCL
            Y(i) = Yo + YY2(i) * SCL
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))
        g.FillPath(BRUSH, grp)
        g.DrawPath(PEN, grp)

        'Draw REINFORCEMENT
        For i = 0 To S.RStop.GetUpperBound(0)
            '2nd Layer are Tsection_InnerFlange1,3,5,...
            DrawHorizontalReinforcementSet(g, S.RStop(i), -0.5 * S.Height + S.RStop(i).CentreCoord, S.FlangeWidth, Xo, Yo,
                                           THETA, THETAR, SCL, 0, S.RStop(i).Position2)
        Next

        'NOW DO FOR SEL BOTTOM REINFORCEMENT
        For i = 0 To S.RSbot.GetUpperBound(0)
            ' Bottom bars are spread across the web width. Position2 again gives the bar count.
            DrawHorizontalReinforcementSet(g, S.RSbot(i), 0.5 * S.Height - S.RSbot(i).CentreCoord, S.WebThickness, Xo, Yo,
                                           THETA, THETAR, SCL, 0, S.RSbot(i).Position2)

            'even layers Tsection_Web2ndLayer , which can be on 1 layer only
        Next

        ' The inner flange layer is split in two halves, one over each flange overhang, each half
        ' holding nBars/2 bars.
        If S.Tsection_HasInnerFlangeReinf Then
            'Draw first 1st layer inner flange reinf along X+ (left) then along X-(right)
            DrawHorizontalReinforcementLayer(g, S.Tsection_InnerFlange,
                                                                -0.5 * S.Height + S.FlangeThickness - S.RStop(0).CentreCoord,
                                                                (S.FlangeWidth - S.WebThickness) / 2 - S.RStop(0).CentreCoord,
                                                                   Xo, Yo, THETA, THETAR, SCL,
                                                                   S.FlangeWidth / 2 - S.WebThickness / 2 - S.RStop(0).CentreCoord,
                                                                   S.Tsection_InnerFlange.nBars / 2)
            DrawHorizontalReinforcementLayer(g, S.Tsection_InnerFlange,
                                                            -0.5 * S.Height + S.FlangeThickness - S.RStop(0).CentreCoord,
                                                            (S.FlangeWidth - S.WebThickness) / 2 - S.RStop(0).CentreCoord,
                                                               Xo, Yo, THETA, THETAR, SCL,
                                                               -S.FlangeWidth / 2 + S.WebThickness / 2 + S.RStop(0).CentreCoord,
                                                               S.Tsection_InnerFlange.nBars / 2)
        End If

        ' A second web layer is drawn only when there is a single bottom group. It sits inward
        ' from that group by one stirrup diameter plus both bar diameters.
        If S.RSbot.GetUpperBound(0) = 0 AndAlso S.Tsection_UseWeb2ndLayer Then
            DrawHorizontalReinforcementLayer(g, S.Tsection_Web2ndLayer,
                                                                0.5 * S.Height - S.RSbot(0).CentreCoord - S.ShearRebar.Diameter - S.RSbot(0).Bar.Diameter - S.Tsection_Web2ndLayer.Bar.Diameter,
                                                                S.WebThickness,
                                                                   Xo, Yo, THETA, THETAR, SCL, 0, S.Tsection_Web2ndLayer.nBars)

        End If

        ' Side bars start at the lowest bottom layer, or at the second web layer when one is used.
        ' They run over the rest of the web below the flange, and the count of sets is
        ' Int(length/RBspace). With H = 36, tf = 6 and cover 3 the start is 15, the length 30 - 15
        ' = 15, and spacing 6 gives 2 sets.
        If S.Tsection_DefineSideBars And S.Tsection_RBspace > 0 Then
            Dim NumBarSets As Integer
            Dim L As Double = S.Height - S.FlangeThickness  'Distance to place side bars. In most cases its half of H
            Dim firstBarY As Double = 0.5 * S.Height - S.RSbot(S.RSbot.GetUpperBound(0)).CentreCoord  'first side bar position is distance

            If S.RSbot.GetUpperBound(0) = 0 AndAlso S.Tsection_UseWeb2ndLayer Then

                'Tsection_Web2ndLayer , which can be on 1 layer only

                firstBarY = 0.5 * S.Height - S.RSbot(0).CentreCoord - S.ShearRebar.Diameter - S.RSbot(0).Bar.Diameter - S.Tsection_Web2ndLayer.Bar.Diameter


            End If
            L = S.Height - S.FlangeThickness
            L -= firstBarY

            NumBarSets = Math.Abs(Int(L / S.Tsection_RBspace))

            ' One call per web face, mirrored at ±(bw/2 - cover).
            DrawVerticalReinforcementAtSpace(g, S.Tsection_RBside, firstBarY, L, Xo, Yo, THETA, THETAR, SCL, -S.WebThickness / 2 + S.RSbot(0).CentreCoord, NumBarSets)

            DrawVerticalReinforcementAtSpace(g, S.Tsection_RBside, firstBarY, L, Xo, Yo, THETA, THETAR, SCL, S.WebThickness / 2 - S.RSbot(0).CentreCoord, NumBarSets)

        End If
    End Sub
    ''' <summary>
    ''' Places nBar dots across Twidth minus cover at both edges, spacing (Twidth - 2c)/max(nBar -
    ''' 1, 1). For Twidth 12, cover 2 and 3 bars the positions are y = -4, 0, 4. A single bar sits
    ''' at -4 rather than at the centre.
    ''' </summary>
    Sub DrawHorizontalReinforcementSet(ByRef g As Drawing.Graphics, ByRef RS As SectionModule.RebarGroup,
                                       ByRef xDraw As Double, ByRef Twidth As Double, ByRef Xo As Integer, ByRef Yo As Integer,
                           ByRef THETA As Double, ByRef THETArad As Double, ByRef SCL As Double,
                           ByRef Yinit As Double, ByRef nBar As Integer)
        ' Nothing is drawn for zero bars, 200 or more bars, or a width that leaves no room after
        ' cover.
        If nBar > 0 And Twidth - 2 * RS.CentreCoord > 0 And nBar < 200 Then
            Dim HBARSPACE As Double = (Twidth - 2 * RS.CentreCoord) / Max(nBar - 1, 1)
            Dim nBarH As Double = -(0.5 * Twidth - RS.CentreCoord) + Yinit
            Dim barX As Double
            Dim x2 As Integer
            Dim barY As Double
            Dim y2 As Integer
            'First Convert X1 to integer.4/29
            x2 = Xo + xDraw * SCL
            ' Without rotation the x pixel is fixed at xDraw and y advances by one spacing per
            ' bar.
            For i% = 1 To nBar
                y2 = Yo + nBarH * SCL + (i - 1) * HBARSPACE * SCL
                barX = 0.5 * Twidth - RS.CentreCoord
                barY = nBarH
                If THETA <> 0 Then
                    Rotate_Coordinates(barX, barY, 0, 0, THETArad)
                    x2 = Xo + barX * SCL
                    y2 = Yo + barY * SCL
                End If
                Draw_Rebar(g, RS.Bar, x2, y2, SCL, System.Drawing.Color.Black)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same placement as DrawHorizontalReinforcementSet, taking the edge offset from the layer's
    ''' Cover instead of a group's CentreCoord.
    ''' </summary>
    Sub DrawHorizontalReinforcementLayer(ByRef g As Drawing.Graphics, ByRef RS As SectionModule.ReinforcementLayer,
                                   ByRef xDraw As Double, ByRef Twidth As Double, ByRef Xo As Integer, ByRef Yo As Integer,
                       ByRef THETA As Double, ByRef THETArad As Double, ByRef SCL As Double,
                       ByRef Yinit As Double, ByRef nBar As Integer)
        If nBar > 0 And Twidth - 2 * RS.Cover > 0 And nBar < 200 Then
            Dim HBARSPACE As Double = (Twidth - 2 * RS.Cover) / Max(nBar - 1, 1)
            Dim nBarH As Double = -(0.5 * Twidth - RS.Cover) + Yinit
            Dim barX As Double
            Dim x2 As Integer
            Dim barY As Double
            Dim y2 As Integer
            'First Convert X1 to integer.4/29
            x2 = Xo + xDraw * SCL
            For i% = 1 To nBar
                y2 = Yo + nBarH * SCL + (i - 1) * HBARSPACE * SCL
                barX = 0.5 * Twidth - RS.Cover
                barY = nBarH
                If THETA <> 0 Then
                    Rotate_Coordinates(barX, barY, 0, 0, THETArad)
                    x2 = Xo + barX * SCL
                    y2 = Yo + barY * SCL
                End If
                Draw_Rebar(g, RS.Bar, x2, y2, SCL, System.Drawing.Color.Black)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Places nBar dots along x starting at xDraw, spaced Twidth/max(nBar - 1, 1), at the fixed
    ''' offset Yinit. Negative lengths are allowed through Abs in the guard.
    ''' </summary>
    Sub DrawVerticalReinforcementAtSpace(ByRef g As Drawing.Graphics, ByRef RS As SlabDesign.Rebar,
                               ByRef xDraw As Double, ByRef Twidth As Double, ByRef Xo As Integer, ByRef Yo As Integer,
                   ByRef THETA As Double, ByRef THETArad As Double, ByRef SCL As Double,
                   ByRef Yinit As Double, ByRef nBar As Integer)
        If nBar > 0 And Math.Abs(Twidth) > 0 And nBar < 200 Then
            Dim HBARSPACE As Double = (Twidth) / Max(nBar - 1, 1)
            Dim nBarH As Double = Yinit
            Dim barX As Double
            Dim x2 As Integer
            Dim barY As Double
            Dim y2 As Integer
            'First Convert X1 to integer.4/29
            x2 = Xo + xDraw * SCL
            For i% = 1 To nBar
                y2 = nBarH
                barY = nBarH * SCL
                ' Bar i sits at xDraw + (i - 1) × spacing, so the first and last bars span the
                ' whole given length when nBar > 1.
                barX = xDraw + HBARSPACE * (i - 1)

                x2 = Xo + barX * SCL
                y2 = Yo + nBarH * SCL
                If THETA <> 0 Then
                    Rotate_Coordinates(barX, barY, 0, 0, THETArad)
                    x2 = Xo + barX * SCL
                    y2 = Yo + barY * SCL
                End If
                Draw_Rebar(g, RS, x2, y2, SCL, System.Drawing.Color.Black)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Mirror of Draw_TSlabSection with the flange on the bottom (positive x) side. Top groups are
    ''' spread across the web and bottom groups across the flange.
    ''' </summary>
    Public Sub Draw_TSlabSectionReversed(ByRef g As Drawing.Graphics, ByRef S As SectionModule.ConcreteSection,
                                ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double,
                                ByRef Fcolor As Drawing.Color)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(7) As Integer
        Dim Y(7) As Integer
        Dim SHINE As Double
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        Dim PEN As New Drawing.Pen(System.Drawing.Color.Black)
        Dim grp As New Drawing2D.GraphicsPath
        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then
            Lp = MOD_3D_Project.GeneralInfo.ConvLD
        End If

        SHINE = SCL / Lp
        Dim THETAR As Double, XX2(7) As Double, YY2(7) As Double

        ' Outline points start at the web's top edge, step out to the flange at H/2 - tf, and
        ' close back at the web.
        XX2(0) = -0.5 * S.Height
        XX2(1) = XX2(0)
        XX2(2) = 0.5 * S.Height - S.FlangeThickness
        XX2(3) = XX2(2)
        XX2(4) = 0.5 * S.Height
        XX2(5) = XX2(4)
        XX2(6) = XX2(3)
        XX2(7) = XX2(3)
        YY2(0) = -0.5 * S.WebThickness
        YY2(1) = 0.5 * S.WebThickness
        YY2(2) = YY2(1)
        YY2(3) = 0.5 * S.FlangeWidth
        YY2(4) = YY2(3)
        YY2(5) = -0.5 * S.FlangeWidth
        YY2(6) = YY2(5)
        YY2(7) = YY2(0)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0!
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCL
        Y(i) = Yo + YY2(i) * SCL
        X1 = S.FlangeWidth * SCL
        Y1 = S.Height * SCL
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 7
            X(i) = Xo + XX2(i) * SCL
            Y(i) = Yo + YY2(i) * SCL
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))
        g.FillPath(BRUSH, grp)
        g.DrawPath(PEN, grp)

        'Draw REINFORCEMENT
        For i = 0 To S.RStop.GetUpperBound(0)
            '2nd Layer are Tsection_InnerFlange1,3,5,...
            DrawHorizontalReinforcementSet(g, S.RStop(i), -0.5 * S.Height + S.RStop(i).CentreCoord, S.WebThickness, Xo, Yo,
                                           THETA, THETAR, SCL, 0, S.RStop(i).Position2)
        Next

        'NOW DO FOR SEL BOTTOM REINFORCEMENT
        For i = 0 To S.RSbot.GetUpperBound(0)
            ' Bottom bars span the flange width here, the reverse of Draw_TSlabSection.
            DrawHorizontalReinforcementSet(g, S.RSbot(i), 0.5 * S.Height - S.RSbot(i).CentreCoord, S.FlangeWidth, Xo, Yo,
                                           THETA, THETAR, SCL, 0, S.RSbot(i).Position2)

            'even layers Tsection_Web2ndLayer , which can be on 1 layer only
        Next

        If S.Tsection_HasInnerFlangeReinf Then
            'Draw first 1st layer inner flange reinf along X+ (left) then along X-(right)
            DrawHorizontalReinforcementLayer(g, S.Tsection_InnerFlange,
                                                                0.5 * S.Height - S.FlangeThickness + S.RSbot(0).CentreCoord,
                                                                (S.FlangeWidth - S.WebThickness) / 2 - S.RSbot(0).CentreCoord,
                                                                   Xo, Yo, THETA, THETAR, SCL,
                                                                   S.FlangeWidth / 2 - S.WebThickness / 2 - S.RSbot(0).CentreCoord,
                                                                   S.Tsection_InnerFlange.nBars / 2)
            DrawHorizontalReinforcementLayer(g, S.Tsection_InnerFlange,
                                                                0.5 * S.Height - S.FlangeThickness + S.RSbot(0).CentreCoord,
                                                                (S.FlangeWidth - S.WebThickness) / 2 - S.RSbot(0).CentreCoord,
                                                               Xo, Yo, THETA, THETAR, SCL,
                                                               -S.FlangeWidth / 2 + S.WebThickness / 2 + S.RSbot(0).CentreCoord,
                                                               S.Tsection_InnerFlange.nBars / 2)
        End If

        ' The second web layer sits below the top group, offset by one stirrup diameter plus both
        ' bar diameters.
        If S.RSbot.GetUpperBound(0) = 0 AndAlso S.Tsection_UseWeb2ndLayer Then
            DrawHorizontalReinforcementLayer(g, S.Tsection_Web2ndLayer,
                                                                  -0.5 * S.Height + S.RStop(0).CentreCoord + S.ShearRebar.Diameter + S.RStop(0).Bar.Diameter + S.Tsection_Web2ndLayer.Bar.Diameter,
                                                                S.WebThickness,
                                                                   Xo, Yo, THETA, THETAR, SCL, 0, S.Tsection_Web2ndLayer.nBars)

        End If

        If S.Tsection_DefineSideBars And S.Tsection_RBspace > 0 Then
            Dim NumBarSets As Integer
            Dim L As Double = S.Height - S.FlangeThickness  'Distance to place side bars. In most cases its half of H
            Dim firstBarY As Double = 0.5 * S.Height - S.RSbot(S.RSbot.GetUpperBound(0)).CentreCoord  'first side bar position is distance

            If S.RSbot.GetUpperBound(0) = 0 AndAlso S.Tsection_UseWeb2ndLayer Then

                'Tsection_Web2ndLayer , which can be on 1 layer only

                firstBarY = -0.5 * S.Height + S.RStop(0).CentreCoord + S.ShearRebar.Diameter + S.RStop(0).Bar.Diameter + S.Tsection_Web2ndLayer.Bar.Diameter


            End If
            L = S.Height - S.FlangeThickness
            L -= firstBarY

            NumBarSets = Math.Abs(Int(L / S.Tsection_RBspace))

            DrawVerticalReinforcementAtSpace(g, S.Tsection_RBside, firstBarY, L, Xo, Yo, THETA, THETAR, SCL, -S.WebThickness / 2 + S.RStop(0).CentreCoord, NumBarSets)

            DrawVerticalReinforcementAtSpace(g, S.Tsection_RBside, firstBarY, L, Xo, Yo, THETA, THETAR, SCL, S.WebThickness / 2 - S.RStop(0).CentreCoord, NumBarSets)

        End If
    End Sub
    ''' <summary>
    ''' Adds the same rectangle outline as Draw_SlabSection to the caller's path without drawing or
    ''' resetting it, so hit testing or clipping sees exactly the drawn shape.
    ''' </summary>
    Public Sub GeneratePath_SlabSection(ByRef grp As Drawing.Drawing2D.GraphicsPath,
                                 ByRef S As SectionModule.ConcreteSection,
                                 ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(3) As Integer
        Dim Y(3) As Integer
        Dim SHINE As Double

        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then Lp = MOD_3D_Project.GeneralInfo.ConvLD

        SHINE = SCL / Lp

        Dim THETAR As Double, XX2(3) As Double, YY2(3) As Double

        XX2(0) = -0.5 * S.Height
        XX2(1) = 0.5 * S.Height
        XX2(2) = XX2(1)
        XX2(3) = XX2(0)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = YY2(0)
        YY2(2) = 0.5 * S.FlangeWidth
        YY2(3) = YY2(2)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0#
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCL
        Y(i) = Yo + YY2(i) * SCL
        X1 = S.FlangeWidth * SCL
        Y1 = S.Height * SCL
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 3
            X(i) = Xo + XX2(i) * SCL
            Y(i) = Yo + YY2(i) * SCL
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))

    End Sub
    ''' <summary>
    ''' Path version of Draw_SlabSectionDistortedScale: the rectangle outline with separate
    ''' horizontal and vertical scales appended to grp.
    ''' </summary>
    Public Sub GeneratePath_SlabSectionDistortedSlace(ByRef grp As Drawing.Drawing2D.GraphicsPath,
                                 ByRef S As SectionModule.ConcreteSection,
                                 ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLX As Double, ByRef SCLY As Double)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim i As Integer
        Dim Xoo As Integer
        Dim Yoo As Integer
        Dim X(3) As Integer
        Dim Y(3) As Integer
        Dim SHINE As Double

        Dim UToI As Double = MOD_3D_Project.GeneralInfo.UnitSystem
        Dim Lp As Double = 12

        If UToI >= 2 Then Lp = MOD_3D_Project.GeneralInfo.ConvLD
        SHINE = SCLX / Lp

        Dim THETAR As Double, XX2(3) As Double, YY2(3) As Double

        XX2(0) = -0.5 * S.Height
        XX2(1) = 0.5 * S.Height
        XX2(2) = XX2(1)
        XX2(3) = XX2(0)
        YY2(0) = -0.5 * S.FlangeWidth
        YY2(1) = YY2(0)
        YY2(2) = 0.5 * S.FlangeWidth
        YY2(3) = YY2(2)

        If THETA <> 0 Then
            THETAR = THETA * PI / 180.0#
            Rotate_CoordinatesMult(XX2, YY2, 0, 0, THETAR)
        End If

        i = 0
        X(i) = Xo + XX2(i) * SCLX
        Y(i) = Yo + YY2(i) * SCLY
        X1 = S.FlangeWidth * SCLX
        Y1 = S.Height * SCLY
        Xoo = X(i)
        Yoo = Y(i)
        For i = 1 To 3
            X(i) = Xo + XX2(i) * SCLX
            Y(i) = Yo + YY2(i) * SCLY
            grp.AddLine(Xoo, Yoo, X(i), Y(i))
            Xoo = X(i)
            Yoo = Y(i)
        Next i
        grp.AddLine(Xoo, Yoo, X(0), Y(0))

    End Sub

#End Region

#Region "CIRCULAR SECTIONS"

    ''' <summary>
    ''' Fills a circle of radius Diameter × SCL/2, converted to whole pixels. A radius that rounds
    ''' below 1 is skipped: d = 0.375 at SCL = 2 gives 0.375, which becomes 0, so nothing is drawn.
    ''' </summary>
    Public Sub Draw_Rebar(ByRef g As Drawing.Graphics, ByRef R As Rebar, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double, ByRef Fcolor As Drawing.Color)
        Dim D As Integer = R.Diameter * SCL / 2
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        If D < 1 Then Exit Sub
        g.FillEllipse(BRUSH, Xo - D, Yo - D, 2 * D, 2 * D)
    End Sub
    ''' <summary>
    ''' Draws the same dot and also leaves its outline in GRP for hit testing. GRP is reset first,
    ''' so it stays empty when the dot is too small to draw.
    ''' </summary>
    Public Sub Draw_Rebar(ByRef g As Drawing.Graphics, ByRef R As Rebar, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double, ByRef Fcolor As Drawing.Color, ByRef GRP As Drawing.Drawing2D.GraphicsPath)
        Dim D As Integer = R.Diameter * SCL / 2
        Dim BRUSH As New Drawing.SolidBrush(Fcolor)
        GRP.Reset()
        If D < 1 Then Exit Sub
        g.FillEllipse(BRUSH, Xo - D, Yo - D, 2 * D, 2 * D)
        GRP.AddEllipse(Xo - D, Yo - D, 2 * D, 2 * D)
        GRP.CloseFigure()
    End Sub
    ''' <summary>
    ''' Places nR bars evenly on a circle of radius rR, starting at angle 0 with X = r·sin and Y =
    ''' r·cos, so the first bar is at (0, r). nR = 4 and r = 9 give (0, 9), (9, 0), (0, -9), (-9,
    ''' 0).
    ''' </summary>
    Public Sub CONC_COL_DetRebarXY(ByRef XR() As Double, ByRef YR() As Double, ByVal nR As Integer, ByVal rR As Double)
        Dim angle As Double
        Dim i As Integer
        angle = 2 * PI / nR
        ReDim XR(nR - 1), YR(nR - 1)
        For i = 0 To nR - 1
            YR(i) = rR * Cos(angle * i)
            XR(i) = rR * Sin(angle * i)
        Next i
    End Sub
    ''' <summary>
    ''' Area of a circular segment with half-angle alpha, D²(α - sinα·cosα)/4. α = π/2 gives the
    ''' half circle πD²/8.
    ''' </summary>
    Public Function CIRCOL_Aseg(ByRef alpha As Double, ByRef D As Double) As Double
        Return D * D * (alpha - Sin(alpha) * Cos(alpha)) / 4.0
    End Function
    ''' <summary>
    ''' First moment of the same segment about the circle's centre, D³·sin³α/12.
    ''' </summary>
    Public Function CIRCOL_Qo(ByRef alpha As Double, ByRef D As Double) As Double
        Return (D ^ 3) * (Sin(alpha) ^ 3) / 12.0
    End Function
    ''' <summary>
    ''' α = π gives πD⁴/64, the full-circle value.
    ''' </summary>
    Public Function CIRCOL_Io(ByRef alpha As Double, ByRef D As Double) As Double
        Return D ^ 4 * (4 * alpha - Sin(alpha)) / 256.0
    End Function
    ''' <summary>
    ''' Centroid distance of the segment from the circle centre, i.e. CIRCOL_Qo divided by
    ''' CIRCOL_Aseg.
    ''' </summary>
    Public Function CIRCOL_Xave(ByRef alpha As Double, ByRef D As Double) As Double
        Dim Aseg As Double = CIRCOL_Aseg(alpha, D)
        Return D ^ 3 * (Sin(alpha) ^ 3) / (12.0 * Aseg)
    End Function
    ''' <summary>
    ''' Balanced state of a circular section: 0.003 at the +D/2 edge with the most negative bar just
    ''' at yield. Bar forces (capped at yield) and a 0.85·f'c segment block give Pb and Mb, and the
    ''' return value is Mb/(D/2).
    ''' </summary>
    Public Function CIRCOL_FindEB(ByRef XR() As Double, ByRef YR() As Double, ByRef AR() As Double,
                            ByRef D As Double, ByRef Fy As Double, ByRef Fc As Double, ByRef Es As Double,
                            ByRef nFY As Double, ByRef Pb As Double, ByRef Mb As Double) As Double
        'This calculates the eccentricty for yielding of the tension reinforcement
        'has to assume some value and revise its linearity
        Dim ey As Double = Fy / Es
        Dim ecu As Double = 0.003
        Dim C As Double, eb As Double, FIRST_XR As Double = XR(0), Cb As Double
        Dim i As Integer
        Dim FSTL() As Double, EsL() As Double
        Dim Aseg As Double, ALPHA As Double
        Dim TotalCS As Double
        ' FIRST_XR ends as the smallest x, the bar farthest into tension.
        For i = 0 To XR.GetUpperBound(0)
            If XR(i) < FIRST_XR Then FIRST_XR = XR(i)
        Next i
        ' C is the strain gradient per unit length. With D = 18, FIRST_XR = -9 and fy/Es = 0.00207
        ' it is 0.00507/18 ≈ 0.000282.
        C = (ecu + ey) / (D / 2 + Math.Abs(FIRST_XR))
        ' eb is the neutral-axis x coordinate. For the same numbers it is 9 - 0.003/0.000282 ≈
        ' -1.65.
        eb = D / 2 - ecu / C
        ReDim FSTL(XR.GetUpperBound(0))
        ReDim EsL(XR.GetUpperBound(0))
        'STEEL STRESSES
        For i = 0 To XR.GetUpperBound(0)
            ' Strain is positive in compression on the +x side. The next two lines cap it at
            ' ±yield, so steel force never exceeds A·fy.
            EsL(i) = (XR(i) - eb) * C
            If EsL(i) < 0 And EsL(i) < -ey Then EsL(i) = -ey
            If EsL(i) > 0 And EsL(i) > ey Then EsL(i) = ey
            FSTL(i) = AR(i) * EsL(i) * Es
        Next i

        'CONCRETE STRESSES
        'STEP 1: FIND ALPHAB TO AVE STRESS IN CONCRETE
        Dim CCstress As Double, Xave As Double, X As Double, TotalCCNTR As Double
        Dim B1 As Double = 0.85
        ' Neutral-axis depth from the compression edge, reduced by β1 = 0.85 to the block depth. X
        ' is then the chord position of the block's lower edge.
        Cb = -eb + D / 2
        Cb *= B1
        X = D / 2 - Cb
        ' Half-angle of the compressed segment. A chord at the centre (X = 0) gives π/2.
        ALPHA = Math.Acos(X / (0.5 * D))
        Aseg = CIRCOL_Aseg(ALPHA, D)
        Xave = CIRCOL_Xave(ALPHA, D)
        ' Concrete block force on the segment, 0.85·f'c times the segment area.
        CCstress = 0.85 * Aseg * Fc
        'CCstress is fce

        'STEP 2: SUM FORCES TO FIND Pb
        For i = 0 To XR.GetUpperBound(0)
            TotalCS += FSTL(i)
        Next i
        TotalCS += CCstress
        Pb = TotalCS

        'STEP 3: SUM MOMENTS TO FIND Mb
        For i = 0 To XR.GetUpperBound(0)
            ' Moments are taken about the chord at X. The concrete resultant acts at the segment
            ' centroid Xave.
            TotalCCNTR += FSTL(i) * (XR(i) - X)
        Next i
        TotalCCNTR += CCstress * (Xave - X)
        Mb = TotalCCNTR

        Return TotalCCNTR / (0.5 * D)
    End Function

    ''' <summary>
    ''' Design moment capacity of a circular column times 0.9. The bar count comes from
    ''' RStop(0).Position2 and the bars sit evenly on the circle at cover depth. Loads above the
    ''' factored axial capacity give 0.
    ''' </summary>
    Public Function CIRCOL_Mult(ByRef S As ConcreteSection, ByVal MyU As Integer,
                                ByVal P As Double, ByVal R_Spiral As Boolean,
                          ByVal Fspy As Double, ByVal Asp As Double,
                          ByRef EyREB As Double,
                          ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Nreb As Integer = S.RStop(0).Position2
        Dim i As Integer
        Dim Dc As Double
        Dim RC As Double
        Dim CMULT As Double = 0, XR() As Double, YR() As Double, AR() As Double
        Dim STEP1 As Double, ey As Double
        Dim eyPROV As Double = 29000.0, Pb As Double, Mb As Double, PHI_M As Double
        Dim PMAX As Double
        Dim RCOVER As Double = 0.7
        eyPROV = EyREB
        ' Dc is the diameter of the bar circle and RC adds one bar diameter to it.
        Dc = S.Height - 2 * S.RStop(0).CentreCoord
        STEP1 = Dc / 2
        RC = Dc + S.RStop(0).Bar.Diameter

        ' A cover larger than half the height makes the radius negative, and the capacity then
        ' stays 0.
        If Not (STEP1 < 0) Then

            ReDim AR(Nreb - 1)
            ReDim XR(Nreb - 1)
            ReDim YR(Nreb - 1)
            For i = 0 To Nreb - 1
                AR(i) = S.RStop(0).Bar.SteelArea
            Next i

            'DETERMINE REBAR COORDINATES
            CONC_COL_DetRebarXY(XR, YR, Nreb, STEP1)

            ' Factor on the axial capacity: 0.7 for tied, 0.75 for spiral columns.
            If R_Spiral = True Then RCOVER = 0.75

            ' Spiral confinement enters CIRCOL_Pn with Ks = 1.5.
            PMAX = RCOVER * CIRCOL_Pn(AR, S.Height, RC, 1.5, R_Spiral, S.SteelYieldStrength, S.ConcreteStrength, Fspy, Asp, MyI)

            If P > PMAX Then
                CMULT = 0.0
            Else
                ey = eyPROV / S.ElasticModulus '15dec08
                ' Balanced values are computed here into Pb and Mb. The modulus ratio is passed as
                ' the nFY argument.
                CIRCOL_FindEB(XR, YR, AR, Dc, S.SteelYieldStrength, S.ConcreteStrength, eyPROV, ey, Pb, Mb)   '15dec08
                ' The pure-moment capacity from CIRCOL_Mo is computed only when P is exactly 0.
                If P = 0 Then CMULT = CIRCOL_Mo(XR, YR, AR, RC, S.SteelYieldStrength, S.ConcreteStrength, eyPROV, S.ElasticModulus, MyU, MyI)   '15dec08
            End If
        End If
        PHI_M = 0.9
        CIRCOL_Mult = CMULT * PHI_M
    End Function
    ''' <summary>
    ''' Nominal axial capacity of a circular column: α·f'c on the net concrete plus fy on the bars
    ''' plus Ks·Fspy·Asp. The product is multiplied by ConvAE·ConvE. For tied DG = 24, 7.11 of
    ''' steel, f'c 4, fy 60 and no spiral this gives 1424.9 + 426.6 = 1851.5 before that factor.
    ''' </summary>
    Public Function CIRCOL_Pn(ByVal AR() As Double, ByVal DG As Double, ByVal DC As Double, _
                              ByVal Ks As Double, ByVal IsSpiral As Boolean,
                              ByVal Fy As Double, ByVal Fc As Double,
                              ByVal Fspy As Double, ByVal Asp As Double,
                              ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim A As Double
        Dim alpha As Double = 0.8
        Dim i As Integer
        Dim Asft As Double
        For i = 0 To AR.GetUpperBound(0)
            Asft += AR(i)
        Next i

        ' Spiral columns use the core diameter DC and α = 0.85. Tied columns use the gross
        ' diameter DG with α = 0.8.
        If IsSpiral Then
            A = PI * (DC ^ 2) / 4
            A -= Asft
            alpha = 0.85
        Else
            A = PI * (DG ^ 2) / 4
            A -= Asft
        End If
        Dim MM As Double = MyI.ConvAE * MyI.ConvE
        Return (alpha * Fc * A + Fy * Asft + Ks * Fspy * Asp) * MM
    End Function

    ''' <summary>
    ''' Pure-moment capacity of a circular column found by stepping the concrete strain. For each
    ''' strain from 0.0001 to 0.003 in steps of 0.00005, the extreme bar is held at yield, and the
    ''' search stops at the first step where compression balances tension. The moment from the
    ''' previous step is returned, divided by ConvLD.
    ''' </summary>
    Public Function CIRCOL_Mo(ByRef XR() As Double, ByRef YR() As Double, ByRef AR() As Double,
                            ByRef Dc As Double, ByRef Fy As Double, ByRef Fc As Double,
                            ByVal Es As Double, ByRef Econc As Double, ByVal MyU As Integer,
                            ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        Dim ecu As Double
        Dim FIRST_XR As Double = XR(0)
        Dim LAST_XR As Double = XR(0)

        Dim i As Integer, eb As Double, Cb As Double, B1 As Double, ey As Double
        Dim Aseg As Double, x_bar As Double, ALPHA As Double
        Dim TK As Double, TKprev As Double, TCC As Double, TFs As Double
        Dim C As Double
        Dim FSL() As Double, eSL() As Double, EcT As Double, eCC As Double
        Dim Cc As Double
        'Find tension most rebar extreme distances
        For i = 0 To XR.GetUpperBound(0)
            If XR(i) < FIRST_XR Then FIRST_XR = XR(i)
            If XR(i) > LAST_XR Then LAST_XR = XR(i)
        Next i
        ' ey is negative, so tension strains are negative throughout this routine.
        ey = -Fy / Es
        ecu = 0.003
        eCC = 0.0#
        ReDim FSL(XR.GetUpperBound(0))
        ReDim eSL(XR.GetUpperBound(0))
        ' EcT is the modular ratio Es/Ec. Compression bars are weighted by (EcT - 1) for the
        ' concrete they displace.
        EcT = Es / Econc
        'BL STEP 1 will be same for all
        B1 = CONC_B1(Fc, MyU)
        'STEP 2 Start incrementing eCC until the internal forces balance
        For eCC = 0.0001 To ecu Step 0.00005
            'STEP 3 assume ecc exists and solve for c (neutral axis)
            C = (eCC - ey) / (Dc / 2 - FIRST_XR)
            'STEP 4 FIND DISTANCE BETWEEN TOP AND NEUTRAL AXIS
            Cb = eCC / C
            ' eb is the neutral-axis coordinate, found from the curvature and the top-fibre
            ' strain.
            eb = Dc / 2 - Cb
            'Step 5 Calculate internal Forces

            TCC = 0
            TFs = 0
            Cc = 0
            'STEP 5a: FIND REBAR STRESSES
            For i = 0 To XR.GetUpperBound(0)
                ' Linear strain that equals ey at the extreme tension bar and eCC at the top of
                ' the bar circle.
                FSL(i) = ey + C * (XR(i) - FIRST_XR)
                ' Tension bars add their force magnitude to TCC. Compression bars add to TFs.
                If FSL(i) <= 0 Then
                    If Math.Abs(FSL(i)) > Math.Abs(ey) Then FSL(i) = ey
                    eSL(i) = FSL(i) * Es * AR(i) * MyI.ConvAE * MyI.ConvE
                    TCC += Math.Abs(eSL(i))
                Else
                    If Math.Abs(FSL(i)) > Math.Abs(ey) Then FSL(i) = Math.Abs(ey)
                    eSL(i) = FSL(i) * Es * AR(i) * (EcT - 1) * MyI.ConvAE * MyI.ConvE
                    TFs += eSL(i)
                End If
            Next i

            ' The block depth uses β1 on the neutral axis. If the argument exceeds 1 in magnitude,
            ' Acos returns NaN.
            ALPHA = Acos(B1 * eb / (0.5 * Dc))
            Aseg = CIRCOL_Aseg(ALPHA, Dc)
            x_bar = CIRCOL_Xave(ALPHA, Dc)
            ' The segment force grows in proportion to eCC/0.003.
            Cc = 0.85 * Aseg * eCC / ecu

            'Sum moments of internal forces
            For i = 0 To XR.GetUpperBound(0)
                TK += eSL(i) * (XR(i) - eb)
            Next i
            TK += (x_bar - eb) * Cc

            'Step 8 compares Total Forces (concrete compression - steel tension)
            If Cc + TFs >= TCC Then
                ' The first balanced step returns the previous step's moment, which is 0 if
                ' balance happens at the first strain tried.
                TK = TKprev
                Exit For
            End If
            TKprev = TK
            TK = 0
        Next eCC

        ' If balance is never reached by 0.003, TK was reset to 0 at the end of the last pass, so
        ' 0 is returned.
        TK /= MyI.ConvLD
        CIRCOL_Mo = TK

    End Function

    ''' <summary>
    ''' Converts a copy of the section, the rebar modulus and the axial load to base units, then
    ''' calls CIRCOL_Mult with a project info reset to system 1. The moment is converted back with
    ''' 1/UC.Moment.
    ''' </summary>
    Public Function CIRCOL_MultCONV(ByRef S As ConcreteSection, ByVal Paxial As Double, ByVal MyU As Integer, _
                                    ByVal IsSpiral As Boolean, ByVal Fspy As Double, ByVal Asp As Double,
                                    ByRef MCONC() As MaterialRoutines.Material,
                                    ByRef MREB() As MaterialRoutines.Material,
                                    ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim ST As New SectionModule.ConcreteSection(0)
        Dim P1 As Double
        Dim PMAX As Double
        Dim UC As UnitConversions.UnitConversion
        Dim MM As ProjectInfoHelper.ProjectInfo2
        Dim EyREB As Double
        Dim FspyConv As Double
        'UnitConvert(0)= US kip ,ksi, etc
        'UnitConvert(1)= US ft, ksf,kip/ft etc

        EyREB = MREB(S.RebarMatIndex).E
        ' For unit systems 2 and above the spiral yield passed on is the converted
        ' SteelYieldStrength of the copy, not Fspy.
        FspyConv = Fspy
        S.Copy(ST)
        P1 = Paxial
        If MyU >= 2 Then
            'Converts X to ft
            UC = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
            ST.ModifyUnits(UC, False)
            EyREB *= UC.E
            Paxial *= UC.PoissonRatio
            FspyConv = ST.SteelYieldStrength
        End If
        Call ResetProjectInfo(MM, 1)
        If Paxial > PMAX Then
            CIRCOL_MultCONV = 0
        Else
            ' CIRCOL_Mult receives P1, the axial load exactly as passed in.
            CIRCOL_MultCONV = CIRCOL_Mult(ST, 1, P1, IsSpiral, FspyConv, Asp, EyREB, MM)
            If MyU >= 2 Then CIRCOL_MultCONV *= 1 / UC.Moment
        End If

    End Function

    ''' <summary>
    ''' Moment capacity of plain concrete under axial load P. It is limited by tension, S(Ft + P/A),
    ''' and by compression, S(Fc - P/A), each floored at 0. The smaller is divided by ConvLD. For S
    ''' = 288, A = 144, P = 14.4, Ft = 0.3 and Fc = 1.8: 115.2 and 489.6, giving 9.6 with ConvLD 12.
    ''' </summary>
    Public Function PlainConcrete_Mcap(ByRef Sxx As Double, ByRef A As Double, ByRef P As Double, ByRef Ft As Double,
                                       ByRef Fc As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Mt As Double, Mc As Double
        Dim CF As Double = 1
        Dim CL As Double = 1
        CF = MyI.ConvAE * MyI.ConvE
        CL = MyI.ConvLD
        ' A non-positive area leaves both limits at 0, so the capacity is 0.
        If A > 0 Then
            Mt = Sxx * (CF * Ft + P / A)
            Mc = Sxx * (CF * Fc - P / A)
            Mt = Max(Mt, 0)
            Mc = Max(Mc, 0)
        End If
        Dim Mcap As Double = Min(Mt, Mc)
        If MyU >= 1 Then Mcap *= 1 / CL
        Return Mcap
    End Function

    ''' <summary>
    ''' Returns the governing fibre stress times FS. Compression stress counts as is, and tension
    ''' stress is divided by FcTP/100. P/A = 0.1, M·CL/S = 0.4 and FcTP = 10 give fibres -0.3 → 3.0
    ''' and 0.5, so 3.0 governs.
    ''' </summary>
    Public Function PlainConcrete_McapMinFc(ByRef Sxx As Double, ByRef A As Double, ByRef P As Double, ByRef M As Double,
                                            ByRef FcTP As Double, ByRef MyU As Integer, ByRef FS As Double,
                                            ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Fmax As Double
        Dim CS As Double = 1
        Dim CL As Double = 1
        Dim Ag As Double = A
        CL = MyI.ConvLD
        CS = MyI.ConvE / MyI.ConvEA
        Dim f1 As Double
        ' With P = 0 the result is 0/Ag = 0, whatever M is.
        If P = 0 Then
            f1 = P / Ag
            Fmax = f1
        Else
            f1 = -Abs(M * CL / Sxx) + P / A
            Dim f2 As Double = Abs(M * CL / Sxx) + P / A
            If f1 < 0 Then
                Fmax = Abs(f1 / (FcTP / 100))
            ElseIf f1 > 0 Then
                Fmax = f1
            Else
                Fmax = 0
            End If
            If f2 < 0 Then
                Fmax = Max(Abs(f2 / (FcTP / 100)), Fmax)
            ElseIf f2 > 0 Then
                Fmax = Max(f2, Fmax)
            Else
                Fmax = Max(Fmax, 0)
            End If
        End If
        ' CS = ConvE/ConvEA converts the stress back before the factor of safety is applied.
        Fmax /= CS
        Return Fmax * FS
    End Function

#End Region

#Region "CONCRETE SECTION SHEAR CHECK"

#Region "RECTANGULAR DESIGN"

    ''' <summary>
    ''' Concrete shear capacity in kips for a rectangular or circular section, with optional
    ''' axial-load effects, capped at 3.5·√f'c·bd. Bw here is the area b·d, not a width. The result
    ''' is in pounds until divided by 1000.
    ''' </summary>
    Public Function Vconc_Cap_Rect(ByRef S As ConcreteSection, ByRef Av As Double, ByRef Sv As Double,
                                   ByRef Mu As Double, ByRef Vu As Double, ByRef Nu As Double,
                                   ByVal OptionIncludeAxial As Boolean, ByVal OptionIsCircularB As Boolean) As Double
        Dim Fcp As Double = S.ConcreteStrength * 1000.0
        Dim M As Double, V As Double, D As Double, dt As Double, p As Double
        Dim AA As Double
        Dim Bw As Double
        Dim Vf As Double
        Dim Vcr As Double
        Dim XX2 As Double
        Dim Vcap As Double
        'Circular sections limit reinf ratios are not yet decided at RenveVo!
        Try
            D = S.Height

            ' For circular types FlangeWidth is overwritten with Height on S itself. Because S is
            ' ByRef, the caller's section keeps that width.
            If S.Type = ConcType.CircBarCol Or S.Type = ConcType.CircCol Or S.Type = ConcType.CircBarColSpecial Then
                S.FlangeWidth = S.Height
            End If

            ' The sign of Vu picks the tension face: positive uses the bottom bars for d and ρ,
            ' negative the top bars.
            If Vu >= 0 Then
                dt = S.Height - S.RSbot(0).CentreCoord
                p = S.RSbot(0).SteelArea / (S.FlangeWidth * dt)
            Else
                dt = S.Height - S.RStop(0).CentreCoord
                p = S.RStop(0).SteelArea / (S.FlangeWidth * dt)
            End If

            Bw = S.FlangeWidth * dt
            AA = S.FlangeWidth * S.Height
            ' The circular option uses the section's Area and the top (ring) steel for ρ.
            If OptionIsCircularB Then
                AA = S.Area
                dt = S.Height - S.RSbot(0).CentreCoord
                p = S.RStop(0).SteelArea / AA
            End If

            ' Mu becomes an inch-based moment so that V·d/M is dimensionless.
            M = Math.Abs(Mu) * 12
            V = Math.Abs(Vu)

            Vcap = 3.5 * Math.Sqrt(Fcp) * Bw
            If OptionIncludeAxial Then
                ' Axial compression, or tension no greater than 0.02·f'c·bd, takes the
                ' moment-dependent formulas. Stronger tension goes to the tension formula below.
                If Nu >= -0.02 * Fcp * Bw Then
                    If M <> 0 Then
                        If OptionIncludeAxial And Nu <> 0 Then
                            If Nu >= 0 Then
                                ' Modified moment M - N(4h - d)/8. With compression the upper
                                ' limit also rises by √(1 + N/(500·Ag)), with N converted to
                                ' pounds.
                                XX2 = M - Nu * (4 * D - dt) / 8
                                Vcap = 3.5 * Math.Sqrt(Fcp) * Bw * Math.Sqrt(1 + Nu * 1000 / (500 * AA))
                                ' A non-positive modified moment switches to the simple
                                ' compression formula 2(1 + N/(2000·Ag))·√f'c·bd.
                                If XX2 <= 0 Then
                                    Vcr = 2 * (1 + Nu * 1000 / (2000 * AA)) * Math.Sqrt(Fcp) * Bw
                                    GoTo firstExit
                                Else
                                    Vf = V * dt / XX2
                                    Vcr = (1.9 * Math.Sqrt(Fcp) + 2500 * p * Vf) * Bw
                                End If
                            End If
                        Else
                            ' Without axial load, V·d/M is capped at 1. For f'c 4000, bd 204, ρ
                            ' 0.005, Vu 20 and Mu 50 (600 in-units): 20 × 17/600 = 0.567, giving
                            ' (120.2 + 7.1) × 204 ≈ 25960, i.e. 26.0 kips.
                            Vf = V * dt / M
                            Vf = Math.Min(Vf, 1.0)
                        End If
                        Vcr = (1.9 * Math.Sqrt(Fcp) + 2500 * p * Vf) * Bw
                        GoTo firstExit
                    ElseIf Nu = 0 Then
                        ' With no moment and no axial load the basic 2·√f'c·bd applies.
                        Vcr = 2 * Math.Sqrt(Fcp) * Bw
                        GoTo firstExit
                    ElseIf Nu > 0 Then
                        Vcr = 2 * (1 + Nu * 1000 / (2000 * AA)) * Math.Sqrt(Fcp) * Bw
                        GoTo firstExit
                    End If
                End If
                ' Axial tension reduces the capacity by 2(1 + N/(500·Ag)), with Nu negative,
                ' floored at 0.
                Vcr = 2 * (1 + Nu * 1000 / (500 * AA)) * Math.Sqrt(Fcp) * Bw 'axial tension
                Vcr = Math.Max(Vcr, 0)
            Else
                Vcr = 2 * Math.Sqrt(Fcp) * Bw
            End If

firstExit:

            ' Every path is capped at Vcap. With OptionIncludeAxial and compression, Vcap is the
            ' raised limit set above.
            Vcr = Math.Min(Vcr, Vcap)
            'note that Av is not Av-diagonal, but is sum of av-verticals
            Vconc_Cap_Rect = Vcr / 1000.0
        Catch ex As Exception
            Vconc_Cap_Rect = 0.0#
        End Try
    End Function

#Region "CIRCLE SHAPE SECTIONS"

    'Shear Steel capacity is computed using spiral reinforcement and defined spacing.
    'for such characteristic sections presence of 3 types of reinforcemnt are assumed
    'longitudinal 1 is main reinforcement Sh reinforcement is Rh type binder. and spirali Rv reinforcement is of type Rv.
    'However, Rv also serves to longitudinal reinforcement by being a continuous Rh spiral reinforcement.

    Public Function Vu_CIRCOL(ByRef SL As ConcreteSection,
                              ByVal Mu As Double,
                              ByVal Vu As Double,
                              ByRef IsSpiral As Boolean,
                              ByRef V_RebarIsGood As Boolean,
                              ByRef OUTtext As String,
                              ByVal MyU As Integer,
                              ByRef Smax1 As Double,
                              ByRef MeetsSmax As Boolean,
                              ByRef CC As ConcreteCode,
                              ByVal Nu As Double,
                              ByRef OptionIncludeAxial As Boolean) As Double
        ' Shear capacity of a circular column in active units: φ·Vc from Vconc_Cap_Rect in
        ' circular mode plus φ·Vs from Vs_COL. The maximum-spacing limit is reported in Smax1.
        ' MeetsSmax, V_RebarIsGood and OUTtext report whether spacing and steel limits hold.
        Dim PHI_V As Double
        Dim VcapX As Double
        Dim VcapS As Double
        Dim Av As Double
        Dim Sv As Double
        Dim D As Double
        Dim Vc As Double
        Dim Smax As Double
        Dim VsMax As Double
        Dim Ag As Double
        Dim UC As UnitConversions.UnitConversion
        Dim FY_1 As Double
        Dim VuTOT As Double

        Sv = SL.ShearSpacingVertical
        Dim SL1 As ConcreteSection
        SL1 = New ConcreteSection(0)

        SL.Copy(SL1)
        ' Two legs of the shear bar are counted for Av.
        Av = SL.ShearRebar.SteelArea * 2 '9Jul14 Av for shear. RT is used for torsion.
        ' Loads, moment, spacing and Av all go to base units with the section copy, and the
        ' results are converted back at the end.
        If MyU >= 2 Then
            UC = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))  ' Will convert to L1 units
            SL1.ModifyUnits(UC, False)
            Vu *= UC.PoissonRatio
            Nu *= UC.PoissonRatio
            Mu *= UC.Moment
            Sv *= UC.Dx
            Av *= UC.CrossSectionArea
        End If
        'get verticals contribution
        PHI_V = CC.AllowShear

        FY_1 = SL1.SteelYieldStrength
        ' The shear-steel yield is limited to 60.
        If FY_1 > 60 Then FY_1 = 60
        ' Circular mode overwrites FlangeWidth only on the copy SL1.
        VcapX = PHI_V * Vconc_Cap_Rect(SL1, Av, Sv, Mu, Vu, Nu, OptionIncludeAxial, True) '10Jul14 Replaced 0 with MU

        'Calculate Concrete Ag
        D = SL1.Height - 2 * SL1.RStop(0).CentreCoord
        'For computations based in minimum concrete area
        D = Math.Max(D, SL1.Height * 0.8)
        ' The core diameter is at least 0.8·H. For H = 24 with cover 3, 18 < 19.2, so D = 19.2 and
        ' Ag = π × 19.2²/4.
        Ag = PI * D ^ 2 / 4.0

        'IF SPIRAL, CREATE AN EQUIVALENT RECTANGULAR CLOSED STIRRUP WITH DPRIME
        'AS DEPTH, AND RSBOT(0).Ast Equivalent to the full amount of spiral
        'minus the vertical reinforcement used for moment calculations. ie.
        'bath amount of vertical reinforcement is not able to resist shear
        'since the shear reinforcement in the spiral follows a midpoint diagonal
        'alignment and not a vertical one.

        Vc = Vs_COL(Sv, Av, FY_1, D, IsSpiral)

        ' IsSpiral is passed to a Double parameter, so True (−1 as a number) takes the spiral
        ' branch of Vs_COL.
        VcapS = PHI_V * Vc

        ' Limit 4·√f'c·Ag in kips. Steel capacity above twice that fails immediately.
        VsMax = 4 * Math.Sqrt(SL1.ConcreteStrength * 1000) * Ag / 1000  'this computed to Concrete section
        ' The jump skips the summation, so VuTOT stays 0 and Smax stays 0 for this case.
        If VcapS > VsMax * 2 Then
            V_RebarIsGood = False
            OUTtext += "Shear reinf greater than upper limit" + vbCrLf
            GoTo exhand
        End If

        VuTOT = VcapS + VcapX

        ' Spacing limits apply only when |Vu| exceeds half the concrete capacity.
        If Math.Abs(Vu) > VcapX / 2 Then
            If Math.Max(Math.Abs(Vu) - VcapX / 2, 0.05 * Ag) < VsMax Then
                ' Moderate steel demand allows min(D/2, 24), heavier demand min(D/4, 12). D = 20
                ' gives 10 or 5.
                Smax = Math.Min((D / 2), 24)
                If Sv > Smax Then
                    V_RebarIsGood = False
                    MeetsSmax = False
                    VuTOT = VcapS + VcapX / 2
                    OUTtext += "Shear reinf. spacing greater than d/2." + vbCrLf
                Else : GoTo CONTINUE1
                End If
            Else
                Smax = Math.Min((D / 4), 12)
                If Sv > Smax Then
                    V_RebarIsGood = False
                    MeetsSmax = False
                    VuTOT = VcapS + VcapX / 2
                    OUTtext = "Shear reinf. spacing greater than d/4." + vbCrLf
                Else
CONTINUE1:
                    V_RebarIsGood = True
                    VuTOT = VcapS + VcapX / 2
                End If
            End If
        Else
            ' In every path past the early exit the returned capacity is φVs plus half of φVc.
            VuTOT = VcapS + VcapX / 2
            V_RebarIsGood = True
        End If
exhand:
        Smax1 = Smax
        If MyU >= 2 Then
            VuTOT *= 1 / UC.PoissonRatio
            Smax1 *= 1 / UC.Dx
        End If

        Vu_CIRCOL = VuTOT  'in global units
    End Function


    ''' <summary>
    ''' Shear capacity of a circular section in kips using the effective depth max(H - 2·cover,
    ''' 0.8·H) and its circle area. It uses (1.9·√f'c + 2500·ρ·Vd/M) on that area, or Vcap when M =
    ''' 0, capped at 3.5·√f'c·b·d. V·d/M is not limited to 1 here.
    ''' </summary>
    Public Function Vconc_Cap_CIRC(ByRef S As ConcreteSection, ByRef Av As Double, ByRef Sv As Double,
                                   ByRef Mu As Double, ByRef Vu As Double) As Double
        Dim Fcp As Double = S.ConcreteStrength * 1000.0!
        Dim M As Double, V As Double, D As Double, dt As Double, p As Double
        Dim Vcr As Double
        Dim Vcap As Double
        Try
            dt = S.Height - 2 * S.RStop(0).CentreCoord
            dt = Math.Max(dt, S.Height * 0.8)
            D = PI * (dt ^ 2) / 4
            p = S.RSbot(0).SteelArea / D
            M = Math.Abs(Mu) * 12
            V = Math.Abs(Vu)
            Vcap = 3.5 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            If M <> 0 Then
                Vcr = (1.9 * Math.Sqrt(Fcp) + 2500 * p * (V * dt / M)) * D
            Else
                Vcr = Vcap
            End If
            Vcr = Math.Min(Vcr, Vcap)
            Vconc_Cap_CIRC = Vcr / 1000
        Catch ex As Exception
            Vconc_Cap_CIRC = 0.0#
        End Try
    End Function


    ''' <summary>
    ''' Shear steel capacity Av·fy·d/s for hoops. For a spiral each turn is inclined at α =
    ''' atan(s/(2d)), and the capacity is multiplied by sinα + cosα. With s = 4 and d = 20, α ≈
    ''' 0.0997 and the factor is ≈ 1.0945.
    ''' </summary>
    Public Function Vs_COL(ByRef S As Double, ByRef Av As Double, ByRef Fy As Double, ByRef d As Double,
                           ByRef IsSpiral As Double) As Double
        'A single set of hoops far away from concrete core
        If IsSpiral = 0.0R Then
            Return (Av * Fy * d) / S
        Else
            Dim ALPHA As Double = Math.Atan(0.5 * S / d)
            Return (Av * Fy * (Math.Sin(ALPHA) + Math.Cos(ALPHA))) * d / S
        End If
    End Function

#End Region

#Region "RECTANGULAR SLAB"

    ''' <summary>
    ''' Slab shear in kips: 2·√f'c·b·d plus Av·fy·d/s when both are positive, capped at 6·√f'c·b·d,
    ''' with fy limited to 60000 psi. For f'c 4000, b 12 and d 10 the concrete part is about 15.2
    ''' kips and the cap about 45.5.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef S As ConcreteSection, ByRef Av As Double, ByRef Sv As Double,
                                   ByRef Vu As Double) As Double
        Dim Fcp As Double = S.ConcreteStrength * 1000.0 'Psi
        Dim Fyp As Double = S.SteelYieldStrength * 1000.0

        Fyp = Math.Min(Fyp, 60000)

        Dim dt As Double, p As Double
        Dim Vcr As Double
        Dim Vcap As Double
        Dim Av_d As Double
        Try
            ' The sign of Vu selects which face's bars set d.
            If Vu >= 0 Then
                dt = S.Height - S.RSbot(0).CentreCoord
                p = S.RSbot(0).SteelArea / (S.FlangeWidth * dt)
            Else
                dt = S.Height - S.RStop(0).CentreCoord
                p = S.RStop(0).SteelArea / (S.FlangeWidth * dt)
            End If
            Vcap = 6 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            Vcr = 2 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            'Add shear due to reinforcement
            If Sv > 0 And Av > 0 Then
                Av_d = Av * Fyp * dt / Sv
            End If
            Vcr = Av_d + Vcr
            Vcr = Math.Min(Vcr, Vcap)
            Vconc_Cap_Slab = Vcr / 1000
        Catch ex As Exception
            Vconc_Cap_Slab = 0.0#
        End Try
    End Function

    ''' <summary>
    ''' Same formula as the three-argument overload, run on a copy converted to base units with Av
    ''' and Sv scaled by the UnitConvert ratios. The result is returned in active units. A failure
    ''' inside gives 0.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef SL As ConcreteSection, ByRef Av1 As Double, ByRef Sv1 As Double,
                                   ByRef Vu As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim UN As Integer
        Dim Fcp As Double
        Dim Fyp As Double
        Dim dt As Double, p As Double
        Dim Av_d As Double
        Dim Vcr As Double
        Dim Vcap As Double
        Dim S As ConcreteSection = New ConcreteSection(0)
        Dim Av As Double = Av1
        Dim Sv As Double = Sv1
        Dim UC As UnitConversions.UnitConversion
        SL.Copy(S)
        Try
            If MyI.UnitSystem >= 2 Then 'make an L1 replica
                UN = MyI.UnitSystem
                UC = ModMain.DetermineUnitConvertor(UnitConvert(UN - 1), UnitConvert(0)) ' converts to L1
                S.ModifyUnits(UC, False)
                ' Spacing and area are scaled directly by the active-to-base factor ratios instead
                ' of through UC.
                Sv *= UnitConvert(UN - 1).Dx / UnitConvert(0).Dx
                Av *= UnitConvert(UN - 1).CrossSectionArea / UnitConvert(0).CrossSectionArea
            End If
            Fcp = S.ConcreteStrength * 1000.0 'Psi
            Fyp = S.SteelYieldStrength * 1000.0
            If Vu >= 0 Then
                dt = S.Height - S.RSbot(0).CentreCoord
                p = S.RSbot(0).SteelArea / (S.FlangeWidth * dt)
            Else
                dt = S.Height - S.RStop(0).CentreCoord
                p = S.RStop(0).SteelArea / (S.FlangeWidth * dt)
            End If
            Vcap = 6 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            Vcr = 2 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            'Add shear due to reinforcement
            If Sv > 0 And Av > 0 Then
                Av_d = Av * Fyp * dt / Sv
            End If
            Vcr = Av_d + Vcr
            Vcr = Math.Min(Vcr, Vcap)
        Catch ex As Exception
            Vcr = 0.0#
        End Try
        Vcr /= 1000
        If MyI.UnitSystem >= 2 Then Vcr *= (1 / UC.PoissonRatio)
        Vconc_Cap_Slab = Vcr   'in global units
    End Function

    ''' <summary>
    ''' Takes Av from the section's shear bar spread over FlangeWidth at ShearSpacingHorizontal and
    ''' Sv from ShearSpacingVertical, then applies the slab shear formula in base units. The result
    ''' is converted back to active units.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef SL As ConcreteSection, ByRef Vu As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim UN As Integer
        Dim Fcp As Double
        Dim Fyp As Double
        Dim dt As Double, p As Double
        Dim Av_d As Double
        Dim Vcr As Double
        Dim Vcap As Double
        Dim S As ConcreteSection = New ConcreteSection(0)
        Dim Av As Double = 0.0#
        Dim Sv As Double = SL.ShearSpacingVertical
        Dim UC As UnitConversions.UnitConversion
        'Sometimes selected rebars have 0 capacity
        Try
            ' Division by a zero spacing does not throw for Doubles. A positive bar area gives
            ' Infinity, which the later Min against Vcap bounds.
            Av = SL.ShearRebar.SteelArea * SL.FlangeWidth / SL.ShearSpacingHorizontal
        Catch ex As Exception
            Av = 0.0#
        End Try
        SL.Copy(S)

        Try
            If MyI.UnitSystem >= 2 Then 'make an L1 replica
                UN = MyI.UnitSystem
                UC = ModMain.DetermineUnitConvertor(UnitConvert(UN - 1), UnitConvert(0)) '0=L1 converts to L1
                S.ModifyUnits(UC, False)
                Sv *= UnitConvert(UN - 1).Dx / UnitConvert(0).Dx
                Av *= UnitConvert(UN - 1).CrossSectionArea / UnitConvert(0).CrossSectionArea
            End If
            Fcp = S.ConcreteStrength * 1000.0 'Psi
            Fyp = S.SteelYieldStrength * 1000.0
            ' Shear steel yield is limited to 60000 psi as in the first overload.
            Fyp = Math.Min(Fyp, 60000)

            If Vu >= 0 Then
                dt = S.Height - S.RSbot(0).CentreCoord
                p = S.RSbot(0).SteelArea / (S.FlangeWidth * dt)
            Else
                dt = S.Height - S.RStop(0).CentreCoord
                p = S.RStop(0).SteelArea / (S.FlangeWidth * dt)
            End If
            Vcap = 6 * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            Vcr = 2.0# * Math.Sqrt(Fcp) * S.FlangeWidth * dt
            'Add shear due to reinforcement
            If Sv > 0 And Av > 0 Then
                Av_d = Av * Fyp * dt / Sv
            End If
            Vcr = Av_d + Vcr
            Vcr = Math.Min(Vcr, Vcap)
        Catch ex As Exception
            Vcr = 0.0#
        End Try
        Vcr /= 1000.0#
        If MyI.UnitSystem >= 2 Then Vcr *= (1 / UC.PoissonRatio)
        Vconc_Cap_Slab = Vcr 'in global units
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Code 0 only: FR × 2·√f'c with f'c converted to psi, returned in the active stress unit. For
    ''' f'c = 4 ksi and FR = 0.75: 0.75 × 2 × 63.25 = 94.9 psi, i.e. 0.0949 ksi. Other codes return
    ''' 0.
    ''' </summary>
    Public Function VFrFvc_ACI318(ByRef Icode As Integer, ByRef Fc1 As Double, ByRef FR As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim L As Double = Fc1
        Dim T As Double
        Dim EL As Double = 1000
        If Icode = 0 Then
            Select Case MyU
                Case 1
                    EL = 1000.0#
                Case Is >= 2
                    ' EL turns ksi into psi and also rescales by the DensityFactor ratio when the
                    ' active system is not 1.
                    EL = 1000.0# * UnitConvert(MyU - 1).DensityFactor / UnitConvert(0).DensityFactor
            End Select

            L *= EL
            'FOR NORMAL CONCRETE = 2.0 * Math.Sqrt(L)
            T = FR * 2.0 * Math.Sqrt(L)
            T /= 1000.0#
            ' Undoes the DensityFactor scaling so that the result is in the caller's stress unit.
            If MyU >= 2 Then T *= UnitConvert(0).DensityFactor / UnitConvert(MyU - 1).DensityFactor
        End If
        VFrFvc_ACI318 = T
    End Function

#End Region

#End Region

#End Region

End Module
