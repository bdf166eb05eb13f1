''' <summary>
''' Holds trench-panel slurry stability cases. Each SlurryCombination carries its inputs, a column
''' of elevations down the trench and per-depth results. A case is set up by ResetSlurryCombination,
''' or read back through FromString, OpenCombsFromString or ReadXML. SetTrenchElevations then splits
''' the trench depth into DivisionCount steps and sizes the result arrays to match.
''' AnalyzeTrenchStabilityT derives the division count from the mesh, sets the elevations and passes
''' the case to PanelStability (a planar wedge sweep) or PanelStabilitySlopeSolution (a slice-based
''' analysis), which fill the result arrays and two text tables. GenerateFSTHtable and
''' PrintSlurryCombinations turn the filled cases into grids for output.
''' </summary>
Friend Module SlurryModule

    Public DefaultFlag As Boolean = CBool(BinaryResources.GetInt(1))
    ''' <summary>
    ''' Shared by every case in the module; ResetSlurryCombination sets it back to GetInt(1) each
    ''' time any case is reset.
    ''' </summary>
    Public SelectedIndex As Integer
    Public DefaultIndex As Integer = BinaryResources.GetInt(1)
    ''' <summary>
    ''' Module-level store of cases. The array overload of AnalyzeTrenchStabilityT writes its output
    ''' strings, calculated flag and analysis results into this array at the same index it reads
    ''' from its MYSBS argument, so it must have at least as many slots.
    ''' </summary>
    Public Combinations() As SlurryCombination

    ''' <summary>
    ''' One slurry trench case. The input fields drive the analysis, EL holds the elevations the
    ''' analysis steps through, and the result arrays hold one value per elevation slot, all sized
    ''' together by SetTrenchElevations.
    ''' </summary>
    Public Class SlurryCombination
        Public name As String
        ''' <summary>
        ''' Number of depth divisions. SetTrenchElevations sizes EL and the result arrays to this
        ''' upper bound, and AnalyzeTrenchStabilityT recomputes it as CInt(Dtrench / MyMesh) before
        ''' each run.
        ''' </summary>
        Public DivisionCount As Integer = BinaryResources.GetInt(71)
        Public IsActive As Boolean
        ''' <summary>
        ''' Index into the DesignSection array passed to the array overload of
        ''' AnalyzeTrenchStabilityT; it selects the section, its boring and its custom-line mode for
        ''' this case.
        ''' </summary>
        Public DSindex As Integer

        Public MyStage As Integer
        ''' <summary>
        ''' Wall index. SetTrenchElevations reads the starting X and Y from Bor.MyWall at this
        ''' index, and the slope solution passes it to SetSlices.
        ''' </summary>
        Public Windex As Integer
        ''' <summary>
        ''' Target height of one division. For example, Dtrench 12 with MyMesh 0.5 gives 24
        ''' divisions, while MyMesh 0.7 gives CInt(17.14) = 17.
        ''' </summary>
        Public MyMesh As Double
        Public MyColor As System.Drawing.Color

        ''' <summary>
        ''' Read by the slope solution as the centre height of the search settings, and as the level
        ''' from which the slurry depth is measured when building SlurryTop.
        ''' </summary>
        Public Top As Double
        Public SlurryEL As Double
        ''' <summary>
        ''' Printed as EL at slot GetInt(1) minus WaterEL, which gives the water depth below the
        ''' trench surface.
        ''' </summary>
        Public WaterEL As Double

        ''' <summary>
        ''' Plan position of the trench face. X is where the ground surface elevation and the water
        ''' level are sampled, and Y is the centre of the loaded strip in the slope solution.
        ''' </summary>
        Public X As Double
        Public Y As Double

        ''' <summary>
        ''' Set from CBool(GetInt(0)) after an analysis returns normally, and from CBool(GetInt(1))
        ''' when an analysis throws.
        ''' </summary>
        Public SLcombIsCalculated As Boolean = CBool(BinaryResources.GetInt(1))
        Public IncludeFluidFriction As Boolean = CBool(BinaryResources.GetInt(1))
        Public BoringN As Integer

        ''' <summary>
        ''' Variation terms that are added to the base soil and slurry inputs. svf is added to
        ''' friction angles, svc to cohesion, svG to soil unit weight, svGSL to slurry unit weight
        ''' and svDslurry to the slurry depth, while svW is subtracted from the water elevation.
        ''' Soil terms apply only where the layer's Nvar or Nvar2 multiplier allows.
        ''' </summary>
        Public svf As Double
        Public svc As Double
        Public svW As Double
        Public svG As Double
        Public svGSL As Double
        Public svDslurry As Double

        ''' <summary>
        ''' Trench depth. The deepest EL slot is set to the surface elevation minus this value, so
        ''' the division step is Dtrench / DivisionCount.
        ''' </summary>
        Public Dtrench As Double
        Public Dslurry As Double
        ''' <summary>
        ''' Slurry unit weight. Together with svGSL and ProjectInfo.v it forms SlurryWeight, which
        ''' scales the slurry pressure on the wedge.
        ''' </summary>
        Public Gsl As Double

        Public SideCRed As Double
        ''' <summary>
        ''' Uniform surcharge Q. When UseCustomQ is off it loads the top of each trial wedge, adds
        ''' to the near-surface side resistance and, with UseActive2D, raises the active pressure by
        ''' Surcharge times Ka.
        ''' </summary>
        Public Surcharge As Double
        ''' <summary>
        ''' Printed in place of the surcharge value when UseCustomQ is set; when UseCustomQ is off
        ''' its column shows a fixed text instead.
        ''' </summary>
        Public Qindex As Integer
        Public UseCustomQ As Boolean

        ''' <summary>
        ''' Panel length. Every wedge force is multiplied by it, the side-surcharge band reaches
        ''' this far below the surface, and the array analysis passes it as PlotElevation.
        ''' </summary>
        Public Ls As Double
        Public W As Double

        Public GelStrength As Double
        Public UseIncreaseInC_Gel As Boolean
        Public IntelligentSearch As Boolean
        ''' <summary>
        ''' Margins used when IntelligentSearch narrows the trial-angle window. The next depth
        ''' sweeps from the smaller of the last slip and critical angles minus StartAminus, up to
        ''' the larger plus StartAplus.
        ''' </summary>
        Public StartAminus As Double
        Public StartAplus As Double

        ''' <summary>
        ''' Selects the mobilised-ratio mode. MobilisedRatios then holds slurry force over active
        ''' plus water force, and the active-pressure table is written; otherwise it holds the
        ''' lowest base-only safety factor.
        ''' </summary>
        Public UseActive2D As Boolean
        ''' <summary>
        ''' With UseActive2D, this takes the water force out of the denominator and subtracts it
        ''' from the slurry force in the numerator of the mobilised ratio.
        ''' </summary>
        Public UseFSNoWater As Boolean = CBool(BinaryResources.GetInt(1))
        ''' <summary>
        ''' Replaces the plane-average fluid friction with a strip-by-strip sum built from side
        ''' stresses and friction angles.
        ''' </summary>
        Public UseVerticalSlices As Boolean = CBool(BinaryResources.GetInt(1))

        ''' <summary>
        ''' Reduces side cohesion through Cfactor = GetDouble(9) - Cred / GetDouble(88); this factor
        ''' multiplies every side cohesion strip.
        ''' </summary>
        Public Cred As Double

        Public Print2D_Detailed As Boolean = CBool(BinaryResources.GetInt(0))
        Public Print3D_Detailed As Boolean = CBool(BinaryResources.GetInt(0))
        Public PrintFS_Enlarged As Boolean = CBool(BinaryResources.GetInt(0))
        Public PrintTH_Enlarged As Boolean = CBool(BinaryResources.GetInt(0))

        ''' <summary>
        ''' Elevations from the trench surface down to its base. Slot GetInt(1) is the ground
        ''' surface at X, and slot DivisionCount is the surface minus Dtrench.
        ''' </summary>
        Public EL() As Double

        ''' <summary>
        ''' ReserveFactors and ShearStrengths are not sized by SetTrenchElevations. The other arrays
        ''' are resized there, and the analysis writes them one slot per elevation.
        ''' </summary>
        Public ReserveFactors() As Double
        Public ShearStrengths() As Double
        Public SafetyFactors() As Double
        Public MobilisedRatios() As Double
        Public SlipAngles() As Double
        Public CriticalAngles() As Double
        ''' <summary>
        ''' Text tables filled by the analysis. OutputRight receives one line per depth for the
        ''' governing angle, and OutputLeft receives the mobilised-ratio rows.
        ''' </summary>
        Public OutputLeft As String
        Public OutputRight As String

        ''' <summary>
        ''' The analysis stores values in these arrays under different names: NormalForces gets base
        ''' cohesion, DrivingForces side cohesion, UpliftForces side surcharge, BaseForces side
        ''' friction, WaterForces slurry force, SliceLengths water force, SlipForces driving force,
        ''' ShearResistances fluid or base friction, NormalReactions the plane normal force and
        ''' TotalForces the resistance.
        ''' </summary>
        Public DrivingForces() As Double
        Public NormalForces() As Double
        Public UpliftForces() As Double
        Public BaseForces() As Double
        Public ShearResistances() As Double
        Public NormalReactions() As Double
        Public WaterForces() As Double
        Public SliceLengths() As Double
        Public TotalForces() As Double
        Public SlipForces() As Double

        ''' <summary>
        ''' Gives a new case its width, top, panel length and mesh defaults and a black colour. EL
        ''' and the result arrays stay unallocated until SetTrenchElevations runs.
        ''' </summary>
        Public Sub New()
            W = BinaryResources.GetDouble(9)
            Top = BinaryResources.GetDouble(8)
            Ls = BinaryResources.GetDouble(60)
            MyMesh = BinaryResources.GetDouble(11)
            MyColor = Drawing.Color.Black
        End Sub

        ''' <summary>
        ''' Restores MYSB to defaults and rebuilds its elevation column. Unit-dependent sizes come
        ''' first, then the common factors, then SetTrenchElevations. That last call uses this
        ''' instance's DivisionCount, not MYSB's.
        ''' </summary>
        Public Sub ResetSlurryCombination(ByRef MYSB As SlurryCombination, ByRef MyBoring As SummaryTableBuilder.DesignSection, ByRef BoringIndex As Integer, ByRef SectionIndex As Integer, ByRef project As CountryLookup.ProjectModel)

            SelectedIndex = BinaryResources.GetInt(1)

            ' Only the two listed unit-system cases set depths, unit weight, panel length, width
            ' and mesh. For any other UnitSystem those fields keep their current values.
            Select Case project.GeneralInfo.UnitSystem

                Case BinaryResources.GetInt(0)
                    MYSB.Dtrench = BinaryResources.GetDouble(87)
                    MYSB.Dslurry = BinaryResources.GetDouble(11)
                    MYSB.Gsl = BinaryResources.GetDouble(89)
                    MYSB.Ls = BinaryResources.GetDouble(377)
                    MYSB.W = BinaryResources.GetDouble(43)
                    MYSB.MyMesh = BinaryResources.GetDouble(11)

                Case Is >= BinaryResources.GetInt(3)
                    MYSB.Dtrench = BinaryResources.GetDouble(96)
                    MYSB.Dslurry = BinaryResources.GetDouble(111)
                    MYSB.Gsl = BinaryResources.GetDouble(611)
                    MYSB.Ls = BinaryResources.GetDouble(60)
                    MYSB.W = BinaryResources.GetDouble(9)
                    MYSB.MyMesh = BinaryResources.GetDouble(17)

            End Select
            ' The variation terms and the surcharge are all reset to the same GetDouble(8) value,
            ' so a reset case carries no variation unless it is edited afterwards.
            MYSB.IsActive = CBool(BinaryResources.GetInt(0))
            MYSB.BoringN = BinaryResources.GetInt(0)
            MYSB.svc = BinaryResources.GetDouble(8)

            MYSB.SideCRed = BinaryResources.GetDouble(612)

            MYSB.svf = BinaryResources.GetDouble(8)
            MYSB.svG = BinaryResources.GetDouble(8)
            MYSB.svGSL = BinaryResources.GetDouble(8)

            MYSB.svW = BinaryResources.GetDouble(8)

            MYSB.Surcharge = BinaryResources.GetDouble(8)
            MYSB.Cred = BinaryResources.GetDouble(612)
            MYSB.Qindex = BinaryResources.GetInt(1)
            MYSB.UseCustomQ = CBool(BinaryResources.GetInt(1))

            MYSB.UseActive2D = CBool(BinaryResources.GetInt(1))
            MYSB.IntelligentSearch = CBool(BinaryResources.GetInt(0))

            ' Window margins for IntelligentSearch; they matter only when that flag is set.
            MYSB.StartAminus = BinaryResources.GetDouble(93)
            MYSB.StartAplus = BinaryResources.GetDouble(85)

            ' Runs last so that Dtrench, which was just set above, decides the spacing of the new
            ' elevations.
            SetTrenchElevations(MYSB, BinaryResources.GetInt(1), DivisionCount, MyBoring, BoringIndex, SectionIndex, project)
        End Sub

        ''' <summary>
        ''' Sets the face position, sizes the elevation and result arrays to nD, and fills EL with
        ''' evenly spaced elevations from the ground surface at X down to Dtrench below it. The
        ''' analysis routines depend on every array sized here having the same upper bound nD.
        ''' </summary>
        Public Sub SetTrenchElevations(ByRef MYSB As SlurryCombination, ByVal SectionORboring As Integer, ByVal nD As Integer, ByRef Bor As SummaryTableBuilder.DesignSection, ByRef myboringindex As Integer, ByRef bsectionindex As Integer, ByRef project As CountryLookup.ProjectModel)

            ' X and Y start from the wall entry at Windex. X can then be replaced by a stage
            ' surface point when bsectionindex matches GetInt(0).
            MYSB.X = Bor.MyWall(MYSB.Windex).X
            MYSB.Y = Bor.MyWall(MYSB.Windex).Y
            Dim i As Integer
            Dim elevation As Double

            ' In this branch the X position comes from the RightSurface point of the wall selected
            ' by Windex, at the stage chosen by SectionORboring, instead of from the wall record.
            If bsectionindex = BinaryResources.GetInt(0) Then
                Select Case MYSB.Windex
                    Case 0
                        MYSB.X = Bor.Walls(BinaryResources.GetInt(1)).Stages(SectionORboring).RightSurface(BinaryResources.GetInt(1)).X
                    Case BinaryResources.GetInt(0)
                        MYSB.X = Bor.Walls(BinaryResources.GetInt(0)).Stages(SectionORboring).RightSurface(BinaryResources.GetInt(1)).X
                End Select

            End If

            ' ReDim discards old contents, so earlier results for this case are lost every time
            ' the elevations are rebuilt.
            ReDim MYSB.EL(nD)
            ReDim MYSB.SafetyFactors(nD)
            ReDim MYSB.MobilisedRatios(nD)
            ReDim MYSB.SlipAngles(nD)
            ReDim MYSB.CriticalAngles(nD)

            ReDim MYSB.DrivingForces(nD)
            ReDim MYSB.NormalForces(nD)
            ReDim MYSB.UpliftForces(nD)
            ReDim MYSB.ShearResistances(nD)
            ReDim MYSB.BaseForces(nD)
            ReDim MYSB.NormalReactions(nD)
            ReDim MYSB.WaterForces(nD)
            ReDim MYSB.SliceLengths(nD)
            ReDim MYSB.SlipForces(nD)
            ReDim MYSB.TotalForces(nD)

            ' The surface elevation is sampled at the final X. This is why X must be settled
            ' before this line.
            MYSB.EL(BinaryResources.GetInt(1)) = SurfaceCalculations.Y_SurfaceGeneral(myboringindex, MYSB.X, Bor, project)
            MYSB.EL(nD) = MYSB.EL(BinaryResources.GetInt(1)) - MYSB.Dtrench

            ' Uniform step equal to Dtrench / nD. For example, a surface at 100, Dtrench 6 and nD
            ' 12 give a step of 0.5, so each EL(i) is 100 - 0.5 × i and the slot at nD reaches 94.
            elevation = (MYSB.EL(BinaryResources.GetInt(1)) - MYSB.EL(nD)) / nD

            For i = BinaryResources.GetInt(1) To nD - BinaryResources.GetInt(0)
                MYSB.EL(i) = MYSB.EL(BinaryResources.GetInt(1)) - elevation * i
            Next
        End Sub

        ''' <summary>
        ''' Copies the input settings and the calculated flag from S1 to S2. It does not copy name,
        ''' EL, the result arrays, the output texts or the print flags, so those stay as they were
        ''' in S2.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SlurryCombination, ByRef S2 As SlurryCombination)
            S2.DivisionCount = S1.DivisionCount

            S2.IsActive = S1.IsActive
            S2.DSindex = S1.DSindex

            S2.MyStage = S1.MyStage
            S2.Windex = S1.Windex
            S2.MyMesh = S1.MyMesh

            S2.Top = S1.Top
            S2.SlurryEL = S1.SlurryEL
            S2.WaterEL = S1.WaterEL

            S2.X = S1.X
            S2.Y = S1.Y

            S2.SLcombIsCalculated = S1.SLcombIsCalculated

            S2.IncludeFluidFriction = S1.IncludeFluidFriction
            S2.BoringN = S1.BoringN

            S2.svf = S1.svf
            S2.svc = S1.svc
            S2.svW = S1.svW

            S2.svG = S1.svG
            S2.svGSL = S1.svGSL
            S2.svDslurry = S1.svDslurry

            S2.Dtrench = S1.Dtrench
            S2.Dslurry = S1.Dslurry

            S2.Gsl = S1.Gsl
            S2.SideCRed = S1.SideCRed
            S2.Surcharge = S1.Surcharge
            S2.Qindex = S1.Qindex
            S2.UseCustomQ = S1.UseCustomQ

            S2.Ls = S1.Ls
            S2.W = S1.W

            S2.GelStrength = S1.GelStrength
            S2.UseIncreaseInC_Gel = S1.UseIncreaseInC_Gel

            S2.Cred = S1.Cred
            S2.IntelligentSearch = S1.IntelligentSearch
            S2.StartAminus = S1.StartAminus
            S2.StartAplus = S1.StartAplus

            S2.UseActive2D = S1.UseActive2D
            S2.UseFSNoWater = S1.UseFSNoWater
            S2.UseVerticalSlices = S1.UseVerticalSlices

            S2.MyColor = S1.MyColor
        End Sub

        ''' <summary>
        ''' Deep-copies an array of cases. Every slot from GetInt(1) to the upper bound gets a fresh
        ''' SlurryCombination, so S2 shares no case objects with S1 in those slots. A Nothing source
        ''' gives a Nothing target.
        ''' </summary>
        Public Sub Copy(ByVal S1() As SlurryCombination, ByRef S2() As SlurryCombination)
            If S1 Is Nothing Then
                S2 = Nothing
            Else
                Dim u As Integer = S1.GetUpperBound(BinaryResources.GetInt(1))
                Dim i As Integer
                ReDim S2(u)
                For i = BinaryResources.GetInt(1) To u
                    S2(i) = New SlurryCombination
                    ' The instance method is called on S1(i) only to reach Copy; it reads nothing
                    ' from that instance beyond the two arguments.
                    S1(i).Copy(S1(i), S2(i))
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes every input field and the four print flags as one record, with Separator between
        ''' fields and a decoded terminator after the last one. FromString reads the fields in this
        ''' exact order, so any field added here must be added at the same position there.
        ''' </summary>
        Public Function ToString(ByRef Separator As String, ByRef FileVersion As Double) As String

            ' An empty name is replaced before writing, and the replacement stays on the instance,
            ' so a blank record name is never written.
            If name = "" Then name = "COMB"

            Dim STR As String = ""

            STR &= name & Separator
            STR &= DivisionCount & Separator
            STR &= IsActive & Separator
            STR &= DSindex & Separator
            STR &= MyStage & Separator
            STR &= Windex & Separator

            STR &= MyMesh & Separator
            STR &= Top & Separator
            STR &= SlurryEL & Separator
            STR &= WaterEL & Separator

            STR &= X & Separator

            STR &= Y & Separator
            STR &= SLcombIsCalculated & Separator
            STR &= IncludeFluidFriction & Separator
            STR &= BoringN & Separator
            STR &= svf & Separator
            STR &= svc & Separator
            STR &= svW & Separator
            STR &= svG & Separator
            STR &= svGSL & Separator
            STR &= svDslurry & Separator

            STR &= Dtrench & Separator
            STR &= Dslurry & Separator
            STR &= Gsl & Separator

            STR &= SideCRed & Separator
            STR &= Surcharge & Separator
            STR &= Qindex & Separator
            STR &= UseCustomQ & Separator

            STR &= Ls & Separator
            STR &= W & Separator

            STR &= GelStrength & Separator
            STR &= UseIncreaseInC_Gel & Separator

            STR &= IntelligentSearch & Separator
            STR &= StartAminus & Separator
            STR &= StartAplus & Separator

            STR &= UseActive2D & Separator
            STR &= UseFSNoWater & Separator
            STR &= UseVerticalSlices & Separator

            STR &= Cred & Separator

            ' The colour is written as its ARGB integer; FromString turns it back with
            ' Color.FromArgb.
            STR &= MyColor.ToArgb() & Separator

            STR &= Print2D_Detailed & Separator
            STR &= Print3D_Detailed & Separator
            STR &= PrintFS_Enlarged & Separator
            ' The last field ends with the decoded terminator instead of Separator. FromString
            ' reads it up to ChrW(GetInt(24)) instead.
            STR &= PrintTH_Enlarged & TextDecoder.Decode("", 63212)

            Return STR
        End Function

        ''' <summary>
        ''' Reads one record written by ToString, starting at Start. The fields are read back in the
        ''' order ToString wrote them, and each text is converted by VB's implicit conversion into
        ''' the field's type. Results, EL, OutputLeft and OutputRight are not part of the record.
        ''' </summary>
        Public Function FromString(ByRef Str As String, ByRef Start As Integer, ByRef Separator As String, ByRef FileVersion As Double) As String

            Dim Mytext As String
            Dim N As Integer
            ' Each call takes the next Separator-delimited field from Str at Start. Start is
            ' passed on by reference, so the next call continues from the updated position.
            name = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            DivisionCount = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            IsActive = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            DSindex = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            MyStage = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Windex = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            MyMesh = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Top = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            SlurryEL = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            WaterEL = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            X = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Y = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            SLcombIsCalculated = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            IncludeFluidFriction = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            BoringN = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            svf = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            svc = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            svW = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            svG = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            svGSL = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            svDslurry = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            Dtrench = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Dslurry = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Gsl = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            SideCRed = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Me.Surcharge = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Qindex = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            UseCustomQ = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            Ls = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            W = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            GelStrength = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            UseIncreaseInC_Gel = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            IntelligentSearch = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            StartAminus = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            StartAplus = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            UseActive2D = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            UseFSNoWater = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            UseVerticalSlices = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            Cred = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            ' The colour is set to black and then replaced by the ARGB integer read from the
            ' record.
            MyColor = Drawing.Color.Black

            N = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            MyColor = Drawing.Color.FromArgb(N)

            Print2D_Detailed = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            Print3D_Detailed = UnitConversions.GetTextToCharNew(Str, Start, Separator)

            PrintFS_Enlarged = UnitConversions.GetTextToCharNew(Str, Start, Separator)
            ' The final field is read up to ChrW(GetInt(24)) because ToString ends the record with
            ' its terminator instead of Separator.
            PrintTH_Enlarged = UnitConversions.GetTextToCharNew(Str, Start, ChrW(BinaryResources.GetInt(24)))

            Return Mytext
        End Function

        ''' <summary>
        ''' Builds the text block for a whole array of cases. It holds a decoded lead-in, the upper
        ''' bound, then for each case an index line and its ToString record, and finally a decoded
        ''' trailer; OpenCombsFromString reads this same layout.
        ''' </summary>
        Public Function SaveCombsToString(ByRef sbs() As SlurryCombination, ByRef FileVersion As Double, ByRef Separator As String) As String

            Dim STR As String = ""

            STR &= TextDecoder.Decode("", 61864)

            Dim i As Integer

            ' A missing array is written with -1 as its upper bound and no records.
            If sbs Is Nothing Then
                i = -1
                STR &= i & TextDecoder.Decode("", 62333)
            Else
                i = sbs.GetUpperBound(BinaryResources.GetInt(1))
                STR &= i & TextDecoder.Decode("", 62333)
                For j As Integer = BinaryResources.GetInt(1) To sbs.GetUpperBound(BinaryResources.GetInt(1))
                    ' Each record is preceded by a decoded prefix, its index and a delimiter.
                    ' OpenCombsFromString reads this line and discards it.
                    STR &= TextDecoder.Decode("", 58967) & j & TextDecoder.Decode("", 62333)
                    STR &= sbs(j).ToString(Separator, FileVersion)
                Next
            End If

            STR &= TextDecoder.Decode("", 61401)

            Return STR
        End Function

        ''' <summary>
        ''' Reads the block written by SaveCombsToString. It skips an optional marker token, reads
        ''' the upper bound N, rebuilds sbs with one fresh case per index read by FromString, and
        ''' consumes the trailing token.
        ''' </summary>
        Public Sub OpenCombsFromString(ByRef Str As String, ByRef Start As String, ByRef sbs() As SlurryCombination, ByRef FileVersion As Double, ByRef Separator As String)

            Dim txt As String
            Dim N As Integer

            txt = UnitConversions.GetTextToCharNew(Str, Start, ChrW(BinaryResources.GetInt(24)))

            ' When the first token equals the decoded marker, the count is the token after it, so
            ' both layouts are accepted.
            If txt = TextDecoder.Decode("", 58772) Then
                txt = UnitConversions.GetTextToCharNew(Str, Start, ChrW(BinaryResources.GetInt(24)))
            End If

            ' N receives the token through implicit conversion, so non-numeric text here throws.
            N = txt

            ' The array is rebuilt only when the bound reaches GetInt(1); any smaller bound,
            ' including the -1 written for a missing array, leaves sbs as Nothing.
            If N >= BinaryResources.GetInt(1) Then
                ReDim sbs(N)
                For i As Integer = BinaryResources.GetInt(1) To N

                    ' Consumes the per-record index line that SaveCombsToString writes before each
                    ' record.
                    txt = UnitConversions.GetTextToCharNew(Str, Start, ChrW(BinaryResources.GetInt(24)))

                    sbs(i) = New SlurryCombination
                    sbs(i).FromString(Str, Start, Separator, FileVersion)

                Next
            Else
                sbs = Nothing
            End If

            txt = UnitConversions.GetTextToCharNew(Str, Start, ChrW(BinaryResources.GetInt(24)))
        End Sub

        ''' <summary>
        ''' Analyses every case in MYSBS in turn. For each case it recomputes the division count,
        ''' rebuilds the elevations and runs the wedge or slope solution, depending on the section's
        ''' custom-line mode. An exception in one case is shown and flagged without stopping the
        ''' others.
        ''' </summary>
        Public Sub AnalyzeTrenchStabilityT(ByRef MYSBS() As SlurryCombination, ByRef Bor() As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)

            Dim cassie As BoringHelpers.Boring = New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

            Dim SUclass As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(SUclass)

            ' The loop runs up to the bound of MYSBS, but output strings, results and flags are
            ' written to Combinations at the same index.
            For i As Integer = BinaryResources.GetInt(1) To MYSBS.GetUpperBound(BinaryResources.GetInt(1))

                ' The output tables start from a decoded heading, and the analysis appends its
                ' rows to it.
                Combinations(i).OutputLeft = TextDecoder.Decode("", 61361)
                Combinations(i).OutputRight = TextDecoder.Decode("", 61361)

                Try
                    If MYSBS(i).MyMesh = BinaryResources.GetDouble(8) Then MYSBS(i).MyMesh = BinaryResources.GetDouble(9)

                    ' The mesh check above runs before this division. CInt uses banker's rounding,
                    ' so 12.5 divisions becomes 12 and 13.5 becomes 14.
                    MYSBS(i).DivisionCount = CInt(MYSBS(i).Dtrench / MYSBS(i).MyMesh)
                    ' Remembers which boring the chosen section uses, so printing can show it.
                    MYSBS(i).BoringN = Bor(MYSBS(i).DSindex).BoringIndex

                    ' Stage and stage-or-boring arguments come from this case, and bsectionindex
                    ' is GetInt(1). Whether the X override in SetTrenchElevations runs therefore
                    ' depends on GetInt(1) matching GetInt(0).
                    MYSBS(i).SetTrenchElevations(MYSBS(i), i, MYSBS(i).DivisionCount, Bor(MYSBS(i).DSindex), MYSBS(i).MyStage, BinaryResources.GetInt(1), project)

                    ' Sections in custom-line mode go to the slice-based solution; others use the
                    ' planar wedge sweep with Ls as the PlotElevation depth.
                    If Bor(MYSBS(i).DSindex).UseCustomLineMode = False Then

                        PanelStability(Combinations(i), Combinations(i).OutputLeft, Combinations(i).OutputRight, MYSBS(i).MyStage, Bor(MYSBS(i).DSindex), project.Borings(Bor(MYSBS(i).DSindex).BoringIndex), MYSBS(i).Ls, project.Sleeves)
                    Else

                        PanelStabilitySlopeSolution(Combinations(i), Combinations(i).OutputLeft, Combinations(i).OutputRight, MYSBS(i).MyStage, Bor(MYSBS(i).DSindex), project.Borings(Bor(MYSBS(i).DSindex).BoringIndex), project.Sleeves, SUclass, project)

                    End If

                    Combinations(i).SLcombIsCalculated = CBool(BinaryResources.GetInt(0))

                Catch ex As Exception

                    Combinations(i).SLcombIsCalculated = CBool(BinaryResources.GetInt(1))
                    MsgBox(ex.ToString)
                End Try

            Next

        End Sub

        ''' <summary>
        ''' Analyses one case. Geometry is prepared on MYSB while results and tables go to myCOMB,
        ''' and UseSlopeSolution chooses the method directly instead of reading the section mode.
        ''' </summary>
        Public Sub AnalyzeTrenchStabilityT(ByRef MYSB As SlurryCombination, ByRef Bor As SummaryTableBuilder.DesignSection, ByRef myCOMB As SlurryCombination, ByRef UseSlopeSolution As Boolean, ByVal PlotElevation As Double, ByRef boringIND As Integer, ByRef project As CountryLookup.ProjectModel)

            Dim SUclass As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(SUclass)

            myCOMB.OutputLeft = TextDecoder.Decode("", 59716)
            myCOMB.OutputRight = TextDecoder.Decode("", 59716)

            Dim myIND As Integer

            Try

                If MYSB.MyMesh = BinaryResources.GetDouble(8) Then MYSB.MyMesh = BinaryResources.GetDouble(9)

                ' Same division rule as the array overload: CInt(Dtrench / MyMesh), applied after
                ' the mesh check.
                MYSB.DivisionCount = CInt(MYSB.Dtrench / MYSB.MyMesh)
                MYSB.BoringN = Bor.BoringIndex

                ' myIND is never assigned before this call, so the stage selector handed to
                ' SetTrenchElevations is the Integer default.
                MYSB.SetTrenchElevations(MYSB, myIND, MYSB.DivisionCount, Bor, MYSB.MyStage, boringIND, project)

                If UseSlopeSolution = False Then

                    ' The caller's PlotElevation sets the depth band that caps effective stress,
                    ' while the array overload passes Ls in this place.
                    PanelStability(myCOMB, myCOMB.OutputLeft, myCOMB.OutputRight, MYSB.MyStage, Bor, project.Borings(Bor.BoringIndex), PlotElevation, project.Sleeves)

                Else

                    PanelStabilitySlopeSolution(myCOMB, myCOMB.OutputLeft, myCOMB.OutputRight, MYSB.MyStage, Bor, project.Borings(Bor.BoringIndex), project.Sleeves, SUclass, project)

                End If

                myCOMB.SLcombIsCalculated = CBool(BinaryResources.GetInt(0))

            Catch ex As Exception

                myCOMB.SLcombIsCalculated = CBool(BinaryResources.GetInt(1))
                MsgBox(ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Planar wedge analysis. It first walks down the elevations to build vertical stresses and
        ''' active pressures. Then, for each depth, it sweeps whole-unit trial angles, resolves
        ''' weight, surcharge, water and slurry forces on a wedge down to that depth, and keeps the
        ''' angle with the lowest safety factor, writing results into MYSB's arrays and rows into
        ''' Table and Table2.
        ''' </summary>
        Public Sub PanelStability(ByRef MYSB As SlurryCombination, ByRef Table As String, ByRef Table2 As String, ByRef StageIndex As Integer, ByRef Bor As SummaryTableBuilder.DesignSection, ByRef CASSIE As BoringHelpers.Boring, ByRef PlotElevation As Double, ByRef LINES As List(Of EarthPressure.SoilLayer2))

            Dim WaterIndex As Integer
            Dim SlurryForce, WaterForce, WaterForceCos, WaterForceSin, Qforce As Double
            Dim Csl, PhiSl As Double
            ' Slurry unit weight, including its variation, scaled by the project factor v; it
            ' drives the slurry pressure on every wedge.
            Dim SlurryWeight As Double = (MYSB.Gsl + MYSB.svGSL) * Bor.ProjectInfo.v
            Dim Lslice As Double = MYSB.Ls
            Dim index As Integer = MYSB.BoringN

            Dim Dwater As Double
            Dim nslice, Nvar As Integer
            Dim dH, Phi, GamaWater, Gama As Double
            Dim iWU As Integer
            Dim Q, Qcustom As Double
            Dim useCustomQ As Boolean
            Dim Teta, j, k, i, iRow, i0, CurrentLayer As Integer
            Dim Depth, WaterDepth, Xtop, Xbottom, SideCohesion, SideFriction, SideSurcharge As Double
            Dim NoSideSurcharge As Boolean
            Dim FluidFriction As Long
            Dim Resistance, SigmaMax, BaseCohesion As Double
            Dim SigmaV(), SigmaVeff(), SigmaVside(), Pactive(), Pcustom(), Ko(), Ka() As Double
            Dim ActiveForce, ExtraForce, Denominator, Ratio, Uslurry, Weight, NetHorizontal, NormalForce, DrivingForce As Double
            Dim FS, FSmin, FSbase, FSbaseMin, TanAvg, TanSum, FrictionOn, SlurryDs, Cfactor As Double
            Dim VerticalSlices, IncludeFriction As Boolean
            Dim SliceFriction As Double
            Dim PhiRad(), Csoil() As Double
            Dim SliceLength As Double
            Dim Line As String
            Dim Nvar2 As Integer
            Dim ForceUnit, TetaStart, TetaEnd, Aminus, Aplus As Double

            ' Water elevation at the face for this stage, lowered by the svW variation. Elevations
            ' at or below it count as submerged.
            Dwater = FlowBoundaryHelpers.Water_EL(StageIndex, MYSB.X, Bor, WaterIndex, Bor.Walls(BinaryResources.GetInt(1)).Stages(StageIndex))
            Dwater -= MYSB.svW
            nslice = MYSB.DivisionCount
            Nvar = BinaryResources.GetInt(1)
            ' The ground-water Height field of the wall is used as the water unit weight here and
            ' in the pore pressure below, scaled by v.
            GamaWater = Bor.Walls(BinaryResources.GetInt(1)).GroundWater.Height * Bor.ProjectInfo.v
            Q = MYSB.Surcharge
            Qcustom = BinaryResources.GetDouble(8)
            useCustomQ = MYSB.UseCustomQ
            NoSideSurcharge = CBool(BinaryResources.GetInt(0))

            ReDim SigmaV(nslice)
            ReDim SigmaVeff(nslice)
            ReDim SigmaVside(nslice)
            ReDim Pactive(nslice)
            ReDim Pcustom(nslice)
            ReDim Ko(CASSIE.Nlayers())
            ReDim Ka(CASSIE.Nlayers())
            ActiveForce = BinaryResources.GetDouble(8)
            Dim Xo(nslice) As Double
            ' Slurry surface depth below the trench top, including its variation. It selects the
            ' slurry force formula and the depth above which that force is set to GetDouble(8).
            SlurryDs = MYSB.Dslurry + MYSB.svDslurry
            VerticalSlices = MYSB.UseVerticalSlices
            IncludeFriction = MYSB.IncludeFluidFriction
            SliceFriction = BinaryResources.GetDouble(8)
            ReDim PhiRad(nslice)
            ReDim Csoil(nslice)
            Dim myfont As Font = New Font(TextDecoder.Decode("", 60244), BinaryResources.GetFloat(5))
            Dim myBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.Black)
            Line = ""
            Nvar2 = BinaryResources.GetInt(1)
            ' Divisor applied to forces in the text tables, with a separate value for UnitSystem
            ' GetInt(3).
            ForceUnit = BinaryResources.GetDouble(86)
            If Bor.ProjectInfo.UnitSystem = BinaryResources.GetInt(3) Then
                ForceUnit = BinaryResources.GetDouble(9)
            End If
            ' Initial window of trial angles. Inside the depth loop it is clipped to
            ' GetDouble(309)..GetDouble(317), and IntelligentSearch can narrow it further.
            TetaStart = BinaryResources.GetDouble(9)
            TetaEnd = BinaryResources.GetDouble(613)
            Aminus = MYSB.StartAminus
            Aplus = MYSB.StartAplus
            ' Side cohesion factor. Cred reduces it linearly, and every side cohesion strip below
            ' is multiplied by it.
            Cfactor = BinaryResources.GetDouble(9) - MYSB.Cred / BinaryResources.GetDouble(88)
            FrictionOn = BinaryResources.GetDouble(9)

            ' Every depth slot starts with these values, so a slot that no trial angle improves
            ' keeps them.
            For i0 = BinaryResources.GetInt(1) To nslice
                MYSB.MobilisedRatios(i0) = BinaryResources.GetDouble(86)
                MYSB.SafetyFactors(i0) = BinaryResources.GetDouble(86)
                MYSB.SlipAngles(i0) = BinaryResources.GetDouble(309)
                MYSB.CriticalAngles(i0) = BinaryResources.GetDouble(309)
            Next

            ' Depth of the water level below the elevation of layer GetInt(0). A negative value
            ' means the water stands above that level, which selects the alternative branches for
            ' initial stress and water force.
            WaterDepth = CASSIE.Layers(BinaryResources.GetInt(0)).EL - Dwater
            CurrentLayer = CASSIE.Nlayers()

            ' One earth pressure coefficient pair per layer. Ko is GetDouble(9) minus the sine of
            ' the scaled friction angle, and Ka is that difference divided by the matching sum.
            ' Undrained settings can replace the angle for layers of SoilType GetInt(0).
            For i = BinaryResources.GetInt(1) To CASSIE.Nlayers()
                FrictionOn = BinaryResources.GetDouble(9)
                Nvar = BinaryResources.GetInt(1)
                ' Layers flagged UseInVariation switch Nvar to GetInt(0); the value of Nvar
                ' decides whether svf counts in the check at the FrictionOn step.
                If LINES(CASSIE.Layers(i).SoilTypeIndex).UseInVariation Then
                    Nvar = BinaryResources.GetInt(0)
                End If
                Phi = LINES(CASSIE.Layers(i).SoilTypeIndex).FrictionAngle
                If LINES(CASSIE.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            Phi = BinaryResources.GetDouble(8)
                        Case 2
                            If Not LINES(CASSIE.Layers(i).SoilTypeIndex).IsDrained Then
                                Phi = BinaryResources.GetDouble(8)
                            End If
                    End Select
                End If
                ' If adding the friction variation would take the angle below GetDouble(8),
                ' FrictionOn drops to GetDouble(8) and svf is left out of this layer's
                ' coefficients.
                If Phi + Nvar * MYSB.svf < BinaryResources.GetDouble(8) Then
                    FrictionOn = BinaryResources.GetDouble(8)
                End If
                Ko(i) = BinaryResources.GetDouble(9) - Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                Ka(i) = (BinaryResources.GetDouble(9) - Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            Next

            ' The stress walk starts at the first layer with zero-valued stress slots. The Ko and
            ' Ka loop above ends with CurrentLayer at Nlayers.
            CurrentLayer = BinaryResources.GetInt(1)
            SigmaMax = BinaryResources.GetDouble(8)
            SigmaV(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            SigmaVside(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            SigmaV(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            PhiRad(BinaryResources.GetInt(1)) = LINES(CASSIE.Layers(BinaryResources.GetInt(1)).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' When the water stands above the reference level, the first vertical stress is the
            ' weight of that water column. For example, water 1.5 above with GamaWater 10 gives
            ' 15.
            If WaterDepth < BinaryResources.GetDouble(8) Then
                SigmaV(BinaryResources.GetInt(1)) = Math.Abs(GamaWater * WaterDepth)
            End If

            ' Walks down the elevations once. It tracks the current layer and builds total stress,
            ' effective stress and active pressure for each division.
            For i = BinaryResources.GetInt(1) To nslice

                ' The soil index is read before the layer pointer moves, so the soil properties
                ' for division i come from the layer that was current on entry, while Ka uses the
                ' pointer after it moves.
                iWU = CASSIE.Layers(CurrentLayer).SoilTypeIndex

                Try
                    ' The pointer moves at most one layer per division. Past the last layer the
                    ' index error is swallowed and the clamp below holds it at Nlayers.
                    If MYSB.EL(i) < CASSIE.Layers(CurrentLayer + BinaryResources.GetInt(0)).EL Then
                        CurrentLayer += BinaryResources.GetInt(0)
                    End If
                Catch ex As Exception
                End Try

                If CurrentLayer > CASSIE.Nlayers() Then
                    CurrentLayer = CASSIE.Nlayers()
                End If

                If LINES(iWU).UseInVariation Then
                    Nvar2 = BinaryResources.GetInt(0)
                Else
                    Nvar2 = BinaryResources.GetInt(1)
                End If

                ' Per-division friction angle and cohesion. VerticalSlices later uses these to
                ' build slice friction.
                PhiRad(i) = LINES(iWU).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Csoil(i) = LINES(iWU).Cohesion * Bor.ProjectInfo.w

                ' Undrained case 1 turns friction off and uses undrained strength for SoilType
                ' GetInt(0) layers. Case 2 does the same only for layers not flagged IsDrained,
                ' and case 0 keeps drained values.
                If LINES(iWU).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            PhiRad(i) = BinaryResources.GetDouble(8)
                            Csoil(i) = LINES(iWU).UndrainedShearStrength
                        Case 2
                            If Not LINES(iWU).IsDrained Then
                                PhiRad(i) = BinaryResources.GetDouble(8)
                                Csoil(i) = LINES(iWU).UndrainedShearStrength * Bor.ProjectInfo.w
                            End If
                    End Select
                End If

                ' Submerged divisions use the total unit weight and dry ones the dry weight, each
                ' raised by svG where Nvar2 allows.
                If MYSB.EL(i) <= Dwater Then
                    Gama = LINES(iWU).UnitWeightTotal + MYSB.svG * Nvar2
                Else
                    Gama = LINES(iWU).UnitWeightDry + MYSB.svG * Nvar2
                End If

                ' A negative unit weight is floored at GetDouble(8) before scaling by v, so stress
                ' cannot fall with depth.
                Gama = Math.Max(Gama, BinaryResources.GetDouble(8)) * Bor.ProjectInfo.v
                ' Total stress grows by unit weight times division height. For example, a weight
                ' of 18 over 0.5 thick divisions adds 9 per step.
                SigmaV(i) = SigmaV(i - BinaryResources.GetInt(0)) + Gama * (MYSB.EL(i - BinaryResources.GetInt(0)) - MYSB.EL(i))

                Uslurry = BinaryResources.GetDouble(8)
                ' Pore pressure is counted only below the water elevation, proportional to the
                ' depth under it.
                If MYSB.EL(i) <= Dwater Then
                    Uslurry = Bor.Walls(BinaryResources.GetInt(1)).GroundWater.Height * (Dwater - MYSB.EL(i)) * Bor.ProjectInfo.v
                End If

                ' Effective and side stresses begin equal here. Only SigmaVeff is capped by
                ' SigmaMax later, so the vertical-slice friction sees the uncapped side stress.
                SigmaVeff(i) = SigmaV(i) - Uslurry
                SigmaVside(i) = SigmaV(i) - Uslurry

                If LINES(iWU).UseInVariation Then
                    Nvar = BinaryResources.GetInt(0)
                Else
                    Nvar = BinaryResources.GetInt(1)
                End If

                ' Cohesion for the active pressure comes from the drained field. The undrained
                ' branch below changes PhiRad and Csoil but not Csl.
                Csl = LINES(iWU).Cohesion

                If LINES(iWU).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            PhiRad(i) = BinaryResources.GetDouble(8)
                            Csoil(i) = LINES(iWU).UndrainedShearStrength
                        Case 2
                            If Not LINES(iWU).IsDrained Then
                                PhiRad(i) = BinaryResources.GetDouble(8)
                                Csoil(i) = LINES(iWU).UndrainedShearStrength
                            End If
                    End Select
                End If

                ' Active pressure is effective stress times Ka minus a cohesion term scaled by
                ' GetDouble(11) and Ka raised to GetDouble(17). It uses the layer pointer after it
                ' moved.
                Pactive(i) = SigmaVeff(i) * Ka(CurrentLayer) - BinaryResources.GetDouble(11) * (Csl + Nvar * MYSB.svc) * Bor.ProjectInfo.w * Ka(CurrentLayer) ^ BinaryResources.GetDouble(17)

                ' In the mobilised-ratio mode the plain surcharge adds Surcharge times Ka. In the
                ' custom branch Pcustom is set to GetDouble(8) and added.
                If MYSB.UseActive2D Then
                    Select Case MYSB.UseCustomQ
                        Case False
                            Pactive(i) = Pactive(i) + MYSB.Surcharge * Ka(CurrentLayer)
                            Pcustom(i) = BinaryResources.GetDouble(8)
                        Case True
                            Pcustom(i) = BinaryResources.GetDouble(8)
                            Pactive(i) = Pactive(i) + Pcustom(i)
                    End Select
                End If

                ' Pressures below GetDouble(8) are raised to it, so cohesion cannot produce a pull
                ' on the wall.
                Pactive(i) = Math.Max(Pactive(i), BinaryResources.GetDouble(8))

                ' SigmaMax ends up as the effective stress at the deepest division still inside
                ' the top band. With Dtrench 10 and PlotElevation 3, that band is every point
                ' whose height above the base exceeds 7.
                If MYSB.EL(i) - MYSB.EL(nslice) > MYSB.Dtrench - PlotElevation Then
                    SigmaMax = SigmaVeff(i)
                End If

            Next

            FrictionOn = BinaryResources.GetDouble(9)

            ' Caps every effective stress at SigmaMax. Side friction on each wedge therefore stops
            ' growing below the band.
            For i = BinaryResources.GetInt(1) To nslice
                If SigmaVeff(i) > SigmaMax Then
                    SigmaVeff(i) = SigmaMax
                End If
            Next

            ActiveForce = BinaryResources.GetDouble(8)

            ' One wedge per depth slot, with its tip at EL(iRow). The loop computes the slurry
            ' force first, then the average friction above, then the angle sweep.
            For iRow = BinaryResources.GetInt(1) To nslice

                ' Depth of the wedge tip below the surface slot, for example 100 - 94 = 6.
                Depth = MYSB.EL(BinaryResources.GetInt(1)) - MYSB.EL(iRow)

                ' Slurry force on the wedge face has two forms, depending on whether the slurry
                ' depth is at or below GetDouble(8). Both are multiplied by the panel length.
                If SlurryDs >= BinaryResources.GetDouble(8) Then
                    SlurryForce = SlurryWeight * (Depth - SlurryDs) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11) * Lslice
                ElseIf SlurryDs < BinaryResources.GetDouble(8) Then
                    SlurryForce = SlurryWeight * (Depth - SlurryDs) * (BinaryResources.GetDouble(11) * MYSB.EL(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(11) * SlurryDs + Depth) / BinaryResources.GetDouble(11) * Lslice
                End If

                ' Above the slurry surface the slurry pushes nothing, so the force is reset after
                ' either formula.
                If Depth <= SlurryDs Then
                    SlurryForce = BinaryResources.GetDouble(8)
                End If

                CurrentLayer = BinaryResources.GetInt(1)
                k = BinaryResources.GetInt(1)
                TanSum = BinaryResources.GetDouble(8)

                ' TanSum adds each division's height times the tangent of its adjusted friction
                ' angle, skipping angles at or below GetDouble(8). TanSum divided by Depth is then
                ' the depth-weighted mean tangent; for example, two 2-unit divisions with tangents
                ' 0.6 and 0.4 give 2.0 / 4 = 0.5.
                For k = BinaryResources.GetInt(1) To iRow
                    Try
                        If MYSB.EL(k) < CASSIE.Layers(CurrentLayer + BinaryResources.GetInt(0)).EL Then
                            CurrentLayer += BinaryResources.GetInt(0)
                        End If
                    Catch ex As Exception
                    End Try

                    If CurrentLayer > CASSIE.Nlayers() Then
                        CurrentLayer = CASSIE.Nlayers()
                    End If

                    If LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UseInVariation Then
                        Nvar2 = BinaryResources.GetInt(0)
                    Else
                        Nvar2 = BinaryResources.GetInt(1)
                    End If

                    ' The walk restarts from the first layer for each wedge, with the same forward
                    ' pointer rule as the stress loop.
                    Phi = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).FrictionAngle + Nvar2 * MYSB.svf
                    If Phi > BinaryResources.GetDouble(8) Then
                        TanSum += (MYSB.EL(k - BinaryResources.GetInt(0)) - MYSB.EL(k)) * Math.Tan(Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    End If
                Next

                ' The minimum trackers restart for each depth, so each slot records its own
                ' governing angle.
                FSmin = BinaryResources.GetDouble(614)
                FSbaseMin = BinaryResources.GetDouble(614)

                ' Active force accumulates as trapezoids of the pressure between neighbouring
                ' divisions, times division height and Ls, so it grows with depth and is not reset
                ' per wedge.
                ActiveForce += (Pactive(iRow) + Pactive(iRow - BinaryResources.GetInt(0))) * (MYSB.EL(iRow - BinaryResources.GetInt(0)) - MYSB.EL(iRow)) * MYSB.Ls / BinaryResources.GetDouble(11)
                ExtraForce = BinaryResources.GetDouble(8)

                ' The IntelligentSearch window is clipped to the allowed range before each sweep.
                TetaStart = Math.Min(TetaStart, BinaryResources.GetDouble(309))
                TetaEnd = Math.Min(TetaEnd, BinaryResources.GetDouble(317))

                ' Teta is an Integer, so the sweep moves in whole units and CInt rounds fractional
                ' window ends.
                For Teta = CInt(TetaStart) To CInt(TetaEnd)

                    SideFriction = BinaryResources.GetDouble(8)
                    SideCohesion = BinaryResources.GetDouble(8)
                    SideSurcharge = BinaryResources.GetDouble(8)
                    BaseCohesion = BinaryResources.GetDouble(8)

                    ' Water force acts only when the wedge reaches below the water level and is
                    ' divided by the cosine of the trial angle. When the tip is above the water,
                    ' WaterForce and its components keep their values from the previous
                    ' evaluation.
                    If Depth > WaterDepth Then
                        If WaterDepth >= BinaryResources.GetDouble(8) Then
                            WaterForce = (Depth - WaterDepth) ^ BinaryResources.GetDouble(11) * GamaWater / (BinaryResources.GetDouble(11) * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * Lslice
                        End If
                        If WaterDepth < BinaryResources.GetDouble(8) Then
                            WaterForce = (BinaryResources.GetDouble(11) * Depth - BinaryResources.GetDouble(11) * WaterDepth + Depth) * (Depth - WaterDepth) * GamaWater / (BinaryResources.GetDouble(11) * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * Lslice
                        End If
                        WaterForceSin = WaterForce * Math.Sin(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        WaterForceCos = WaterForce * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    End If

                    ' The plain surcharge loads the wedge top. That top is Depth × tan(Teta) wide
                    ' and Lslice long, so Depth 6, tangent 0.5, Lslice 4 and Q 10 give 120.
                    If Not useCustomQ Then
                        Qforce = Depth * Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Lslice * Q
                    End If

                    ' With UseCustomQ the wedge-top load comes from VerticalSurcharge, given the
                    ' panel length and the wedge-top width.
                    If useCustomQ Then
                        Qforce = CDbl(VerticalSurcharge(Lslice, BinaryResources.GetDouble(8), Depth * Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                    End If

                    CurrentLayer = BinaryResources.GetInt(1)
                    Weight = BinaryResources.GetDouble(8)
                    SideCohesion = BinaryResources.GetDouble(8)
                    SideFriction = BinaryResources.GetDouble(8)
                    SideSurcharge = BinaryResources.GetDouble(8)
                    BaseCohesion = BinaryResources.GetDouble(8)
                    SliceFriction = BinaryResources.GetDouble(8)

                    ' Sums the wedge one division at a time, from the surface down to the tip.
                    ' Each division adds side cohesion, side friction, side surcharge, base
                    ' cohesion, weight and, if chosen, slice friction.
                    For j = BinaryResources.GetInt(1) To iRow

                        ' Horizontal wedge widths at the division's two edges. With the tip at 4,
                        ' a division from 8 to 7 and a tangent of 0.5, Xtop is 2 and Xbottom is
                        ' 1.5.
                        Xtop = (MYSB.EL(j - BinaryResources.GetInt(0)) - MYSB.EL(iRow)) * Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        Xbottom = (MYSB.EL(j) - MYSB.EL(iRow)) * Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                        Try
                            If MYSB.EL(j) < CASSIE.Layers(CurrentLayer + BinaryResources.GetInt(0)).EL Then
                                CurrentLayer += BinaryResources.GetInt(0)
                            End If
                        Catch ex As Exception
                        End Try

                        If CurrentLayer > CASSIE.Nlayers() Then
                            CurrentLayer = CASSIE.Nlayers()
                        End If

                        If LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UseInVariation Then
                            Nvar2 = BinaryResources.GetInt(0)
                        Else
                            Nvar2 = BinaryResources.GetInt(1)
                        End If

                        dH = MYSB.EL(j - BinaryResources.GetInt(0)) - MYSB.EL(j)
                        Csl = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).Cohesion
                        PhiSl = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).FrictionAngle

                        ' For SoilType GetInt(0) layers, undrained case 0 also zeroes the side
                        ' friction angle here, unlike the stress loop. Cases 1 and 2 swap in
                        ' undrained strength as before.
                        If LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                                Case 0
                                    PhiSl = BinaryResources.GetDouble(8)
                                Case 1
                                    PhiSl = BinaryResources.GetDouble(8)
                                    Csl = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UndrainedShearStrength
                                Case 2
                                    If Not LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).IsDrained Then
                                        PhiSl = BinaryResources.GetDouble(8)
                                        Csl = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UndrainedShearStrength
                                    End If
                            End Select
                        End If

                        ' Side cohesion acts on the triangular side faces. It is cohesion with its
                        ' variation, floored at GetDouble(8), times the strip area, Cfactor and
                        ' the project factor w.
                        SideCohesion += Cfactor * Math.Max(BinaryResources.GetDouble(8), Csl + Nvar2 * MYSB.svc) * Bor.ProjectInfo.w * (Xbottom + Xtop) * dH / BinaryResources.GetDouble(11)
                        Phi = Math.Max(BinaryResources.GetDouble(8), PhiSl + Nvar2 * MYSB.svf)
                        ' Side friction uses the layer's normally consolidated Ko, the capped
                        ' effective stress at the strip, the strip area and the tangent of the
                        ' adjusted angle.
                        SideFriction += LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).KoNormallyConsolidated * SigmaVeff(j) * (Xbottom + Xtop) * dH / BinaryResources.GetDouble(11) * Math.Tan(Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                        ' Side surcharge reaches only down to Lslice below the surface and is
                        ' weighted by (Lslice - depth) / Lslice. For example, with Lslice 4 a
                        ' strip at depth 1 counts at 3/4.
                        If MYSB.EL(j) >= MYSB.EL(BinaryResources.GetInt(1)) - Lslice Then
                            If Not useCustomQ Then
                                SideSurcharge += Q * Ko(BinaryResources.GetInt(1)) * (Xbottom + Xtop) * dH * (Lslice - (MYSB.EL(BinaryResources.GetInt(1)) - MYSB.EL(j))) / Lslice / BinaryResources.GetDouble(11)
                            End If
                            If useCustomQ Then
                                ' The custom surcharge is turned back into a pressure by dividing
                                ' the wedge-top force by the top area, then spread like the plain
                                ' surcharge.
                                Qcustom = Qforce / (Lslice * Depth * Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                                SideSurcharge += Qcustom * Ko(BinaryResources.GetInt(1)) * (Xbottom + Xtop) * (Lslice - (MYSB.EL(BinaryResources.GetInt(1)) - MYSB.EL(j))) / Lslice
                                If NoSideSurcharge Then
                                    SideSurcharge = BinaryResources.GetDouble(8)
                                End If
                            End If
                        End If

                        ' Base cohesion acts along the slip plane. Each division contributes
                        ' cohesion times panel length times dH divided by cos(Teta).
                        BaseCohesion += (Csl + Nvar2 * MYSB.svc) * Bor.ProjectInfo.w * Lslice * dH / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        FrictionOn = BinaryResources.GetDouble(9)

                        ' Total or dry weight is chosen by comparing the whole wedge depth with
                        ' WaterDepth, not by each strip's own level. Every strip of a wedge that
                        ' reaches below the water therefore uses the total weight.
                        If Depth >= WaterDepth Then
                            Gama = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UnitWeightTotal
                        Else
                            Gama = LINES(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UnitWeightDry
                        End If

                        ' Strip weight is panel length times the unit weight with its variation,
                        ' floored at GetDouble(16), times v and the strip area.
                        Weight += Lslice * Math.Max(BinaryResources.GetDouble(16), Gama + Nvar2 * MYSB.svG) * Bor.ProjectInfo.v * (Xbottom + Xtop) * dH / BinaryResources.GetDouble(11)

                        ' Slice friction multiplies each division's slope length by the tangent of
                        ' its friction angle, the mean of the side stresses at its two edges,
                        ' cos(Teta) and the panel length.
                        If VerticalSlices Then
                            SliceLength = (MYSB.EL(j - BinaryResources.GetInt(0)) - MYSB.EL(j)) / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                            SliceFriction += SliceLength * Math.Tan(PhiRad(j)) * (SigmaVside(j - BinaryResources.GetInt(0)) + SigmaVside(j)) / BinaryResources.GetDouble(11) * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Lslice
                        End If

                    Next

                    ' Vertical load is weight plus surcharge minus the upward water component. The
                    ' horizontal load is the water component minus the slurry push.
                    Dim VerticalLoad As Double = Weight + Qforce - WaterForceSin
                    NetHorizontal = WaterForceCos - SlurryForce
                    ' The vertical and horizontal balances of the wedge are solved together: first
                    ' for the plane normal force N, then for the driving force along the plane.
                    NormalForce = (VerticalLoad - NetHorizontal / Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) / (Math.Sin(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                    DrivingForce = (NetHorizontal + NormalForce * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) / Math.Sin(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    TanAvg = TanSum / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    ' TanAvg / (Depth / cos) reduces to TanSum / Depth, so the fluid friction is N
                    ' times the depth-weighted mean tangent. CLng rounds to a whole number, so
                    ' 12.6 becomes 13.
                    FluidFriction = CLng(NormalForce * TanAvg / (Depth / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))

                    ' Vertical slices replace that value with the summed slice friction.
                    ' IncludeFriction then adds the net slurry push over the water, floored at
                    ' GetDouble(8), times the same mean tangent.
                    If VerticalSlices Then
                        FluidFriction = CLng(SliceFriction)
                        If IncludeFriction Then
                            FluidFriction = CLng(FluidFriction + Math.Max(SlurryForce - WaterForceCos, BinaryResources.GetDouble(8)) / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * TanAvg / (Depth / Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                        End If
                    End If

                    ' Side terms count GetDouble(11) times, for the two side faces, and base terms
                    ' once. FS is resistance over driving force, so 300 over 200 gives 1.5.
                    Resistance = BinaryResources.GetDouble(11) * SideCohesion + BinaryResources.GetDouble(11) * SideSurcharge + BinaryResources.GetDouble(11) * SideFriction + FluidFriction + BaseCohesion
                    Dim BaseResistance As Double = FluidFriction + BaseCohesion
                    FS = Resistance / DrivingForce
                    FSbase = BaseResistance / DrivingForce

                    ' Records the components of the lowest total safety factor for this depth,
                    ' using the array mapping noted at the field declarations.
                    If FS < FSmin Then
                        MYSB.NormalForces(iRow) = BaseCohesion
                        MYSB.SlipForces(iRow) = DrivingForce
                        MYSB.WaterForces(iRow) = SlurryForce
                        MYSB.SliceLengths(iRow) = WaterForce
                        MYSB.NormalReactions(iRow) = NormalForce
                        MYSB.DrivingForces(iRow) = SideCohesion
                        MYSB.UpliftForces(iRow) = SideSurcharge
                        MYSB.BaseForces(iRow) = SideFriction
                        MYSB.TotalForces(iRow) = Resistance
                        MYSB.ShearResistances(iRow) = FluidFriction
                        MYSB.SafetyFactors(iRow) = FS
                        MYSB.SlipAngles(iRow) = Teta
                        FSmin = FS
                        ' The governing row holds elevation, safety factor, angle and the main
                        ' forces divided by ForceUnit, joined by a decoded separator.
                        Line = Math.Round(MYSB.EL(iRow), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62234) & Math.Round(FS, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62234) & Math.Round(Teta, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62234) & Math.Round(SlurryForce / ForceUnit, BinaryResources.GetInt(0))
                        Line = Line & TextDecoder.Decode("", 62234) & Math.Round(Resistance / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62234) & Math.Round(NormalForce / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62234) & Math.Round(Qforce / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62234) & Math.Round(WaterForce / ForceUnit, BinaryResources.GetInt(0))
                    End If

                    ' The lowest base-only factor sets the critical angle. It fills
                    ' MobilisedRatios only when the mobilised-ratio mode is off.
                    If FSbase < FSbaseMin Then
                        If Not MYSB.UseActive2D Then
                            MYSB.MobilisedRatios(iRow) = FSbase
                        End If
                        FSbaseMin = FSbase
                        MYSB.CriticalAngles(iRow) = Teta
                    End If

                    ' In mobilised-ratio mode this runs for every trial angle, so the stored ratio
                    ' comes from the last angle in the sweep. The denominator has a floor of
                    ' GetDouble(9) and the ratio a cap of GetDouble(85).
                    If MYSB.UseActive2D Then
                        If Not MYSB.UseFSNoWater Then
                            Try
                                Denominator = ExtraForce + ActiveForce + WaterForceCos
                                Denominator = Math.Max(Denominator, BinaryResources.GetDouble(9))
                                Ratio = SlurryForce / Denominator
                                Ratio = Math.Min(Ratio, BinaryResources.GetDouble(85))
                                MYSB.MobilisedRatios(iRow) = Ratio
                            Catch ex As Exception
                                MYSB.MobilisedRatios(iRow) = BinaryResources.GetDouble(85)
                            End Try
                        Else
                            Try
                                Denominator = ExtraForce + ActiveForce
                                Denominator = Math.Max(Denominator, BinaryResources.GetDouble(9))
                                Ratio = (SlurryForce - WaterForceCos) / Denominator
                                Ratio = Math.Min(Ratio, BinaryResources.GetDouble(85))
                                MYSB.MobilisedRatios(iRow) = Ratio
                            Catch ex As Exception
                                MYSB.MobilisedRatios(iRow) = BinaryResources.GetDouble(85)
                            End Try
                        End If
                    End If

                Next

                ' One Table2 line is added per depth, holding the governing angle's row. If no
                ' angle improved on FSmin, the line from the previous depth is repeated.
                Table2 = Table2 & Line & TextDecoder.Decode("", 59421)

                ' Forces here are divided by ForceUnit × Ls, so the table reports values per unit
                ' panel length.
                If MYSB.UseActive2D Then
                    Table = Table & Math.Round(MYSB.EL(iRow), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62234) & Math.Round(MYSB.MobilisedRatios(iRow), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62234) & Math.Round(SlurryForce / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1)) & TextDecoder.Decode("", 62234) & Math.Round(ActiveForce / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1))
                    Table = Table & TextDecoder.Decode("", 62234) & Math.Round(WaterForceCos / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1)) & TextDecoder.Decode("", 62234) & Math.Round(Pcustom(iRow) / ForceUnit, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59421)
                End If

                ' From the second depth on, the next sweep is centred on this depth's slip and
                ' critical angles. For example, angles 40 and 44 with margins 5 and 5 give a
                ' window of 35..49 before the floors are applied.
                If MYSB.IntelligentSearch And iRow > BinaryResources.GetInt(1) Then
                    TetaStart = Math.Min(MYSB.SlipAngles(iRow), MYSB.CriticalAngles(iRow)) - Aminus
                    TetaStart = Math.Max(BinaryResources.GetDouble(9), TetaStart)
                    TetaEnd = Math.Max(MYSB.SlipAngles(iRow), MYSB.CriticalAngles(iRow)) + Aplus
                    TetaEnd = Math.Max(BinaryResources.GetDouble(195), TetaEnd)
                End If

            Next

            ' The decoded heading is added to the front only after every row is in place.
            Table2 = TextDecoder.Decode("", 61003) & Table2
            Table = TextDecoder.Decode("", 61003) & Table

            ' The surface slot has no wedge, so its results are overwritten with GetDouble(8)
            ' after the sweep.
            MYSB.MobilisedRatios(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.SafetyFactors(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.SlipAngles(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.CriticalAngles(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

        End Sub

        ''' <summary>
        ''' Slice-based variant of PanelStability. It uses the same stress walk with soil data from
        ''' project.Sleeves. For each depth and angle it builds a two-point slip line to the stage
        ''' surface, cuts slices with SlopeAnalysis, adds surcharge and slurry loads, and integrates
        ''' side, base and driving forces from the slices.
        ''' </summary>
        Public Sub PanelStabilitySlopeSolution(ByRef MYSB As SlurryCombination, ByRef Table As String, ByRef Table2 As String, ByRef StageIndex As Integer, ByRef Bor As SummaryTableBuilder.DesignSection, ByRef CASSIE As BoringHelpers.Boring, ByRef LINES As List(Of EarthPressure.SoilLayer2), ByRef SUclass As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel)

            Dim WaterIndex As Integer
            Dim SlurryForce, WaterForce, WaterForceCos, WaterForceSin, Qforce, NormalForce As Double
            Dim Pivot As SlopeStability2.SlipPoint
            Dim PointA, PointB As GraphDrawing2.DataPoint
            Dim LeftLimit, RightLimit As Double
            Dim GroundX(), GroundY() As Double
            Dim Csl As Double
            Dim SlurryWeight As Double = (MYSB.Gsl + MYSB.svGSL) * Bor.ProjectInfo.v
            Dim Lslice As Double = MYSB.Ls
            Dim index As Integer = MYSB.BoringN

            Dim Dwater As Double
            Dim nslice As Integer
            Dim Xoffset As Double
            Dim MyStageLocal, Nvar As Integer
            Dim Phi, GamaWater, Gama As Double
            Dim iWU As Integer
            Dim Q As Double
            Dim Teta, s, k, i, iRow, i0, CurrentLayer As Integer
            Dim Depth, WaterDepth, SideCohesion, SideFriction, SideSurcharge, BaseFriction, Resistance, SigmaMax, BaseCohesion As Double
            Dim SigmaV(), SigmaVeff(), SigmaVside(), Pactive(), Pcustom(), Ko(), Ka() As Double
            Dim ActiveForce, ExtraForce, Denominator, Ratio, Uslurry, DrivingForce, FS, FSmin, FSbase, FSbaseMin As Double
            Dim TanSum, FrictionOn, SlurryDs, SlurryTop, Cfactor As Double
            Dim PhiRad(), Csoil() As Double
            Dim Line As String
            Dim Nvar2 As Integer
            Dim ForceUnit, TetaStart, TetaEnd, Aminus, Aplus As Double
            Dim Analysis As SlopeStability2.SlopeAnalysis
            Dim SlipLine As SurfaceLineModule.SurfaceLine
            Dim SearchSettings As SlopeStability2.SlopeSearchSettings
            Dim Dslice, NormalSum As Double

            ' Water level, stress set-up and coefficient loops mirror PanelStability. Only the
            ' soil list and the band used for SigmaMax differ.
            Dwater = FlowBoundaryHelpers.Water_EL(StageIndex, MYSB.X, Bor, WaterIndex, Bor.Walls(BinaryResources.GetInt(1)).Stages(StageIndex))
            Dwater -= MYSB.svW
            nslice = MYSB.DivisionCount
            MyStageLocal = MYSB.MyStage
            Nvar = BinaryResources.GetInt(1)
            GamaWater = Bor.Walls(BinaryResources.GetInt(1)).GroundWater.Height * Bor.ProjectInfo.v
            Q = MYSB.Surcharge
            Dim useCustomQ As Boolean = MYSB.UseCustomQ

            ReDim SigmaV(nslice)
            ReDim SigmaVeff(nslice)
            ReDim SigmaVside(nslice)
            ReDim Pactive(nslice)
            ReDim Pcustom(nslice)
            ReDim Ko(CASSIE.Nlayers())
            ReDim Ka(CASSIE.Nlayers())
            ActiveForce = BinaryResources.GetDouble(8)
            Dim Xo(nslice) As Double
            SlurryDs = MYSB.Dslurry + MYSB.svDslurry
            ' SlurryTop is measured from this instance's Top field and is the level
            ' FluidForceAtBase receives for each slice.
            SlurryTop = Top - SlurryDs
            Dim VerticalSlices As Boolean = MYSB.UseVerticalSlices
            Dim IncludeFriction As Boolean = MYSB.IncludeFluidFriction
            ReDim PhiRad(nslice)
            ReDim Csoil(nslice)
            Dim myfont As Font = New Font(TextDecoder.Decode("", 58660), BinaryResources.GetFloat(5))
            Dim myBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.Black)
            Line = ""
            Nvar2 = BinaryResources.GetInt(1)
            ForceUnit = BinaryResources.GetDouble(86)
            If Bor.ProjectInfo.UnitSystem = BinaryResources.GetInt(3) Then
                ForceUnit = BinaryResources.GetDouble(9)
            End If
            TetaStart = BinaryResources.GetDouble(9)
            TetaEnd = BinaryResources.GetDouble(613)
            Aminus = MYSB.StartAminus
            Aplus = MYSB.StartAplus
            Cfactor = BinaryResources.GetDouble(9) - MYSB.Cred / BinaryResources.GetDouble(88)
            FrictionOn = BinaryResources.GetDouble(9)

            ' One analysis object and one slip line are reused for every trial. The line has
            ' GetInt(3) points: the wedge tip and the surface intersection.
            Analysis = New SlopeStability2.SlopeAnalysis
            SlipLine = New SurfaceLineModule.SurfaceLine
            ReDim SlipLine.Points(BinaryResources.GetInt(3) - 1)

            ' Search settings start from the section's support entry GetInt(1) and are then
            ' overridden: user surface off, centre at the face X and Top, slice width and nMIN
            ' set.
            SearchSettings = Bor.Supports(BinaryResources.GetInt(1))
            SearchSettings.UseUserSurface = CBool(BinaryResources.GetInt(0))
            SearchSettings.UseTensionCrack = CBool(BinaryResources.GetInt(1))
            SearchSettings.CenterX = MYSB.X
            SearchSettings.CenterY = MYSB.Top
            SearchSettings.UseTensionCrack = CBool(BinaryResources.GetInt(1))
            SearchSettings.SliceWidth = BinaryResources.GetDouble(17)
            SearchSettings.nMIN = BinaryResources.GetDouble(43)

            ' Ground surface arrays for this stage are built once and reused by every SetSlices
            ' call.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(MyStageLocal, Bor, GroundX, GroundY, CBool(BinaryResources.GetInt(1)))

            ' Slice width follows the division height but never exceeds the search slice width.
            ' For example, Dtrench 10 over 20 divisions gives 0.5 unless SliceWidth is smaller.
            Dslice = MYSB.Dtrench / nslice
            Dslice = Math.Min(Dslice, SearchSettings.SliceWidth)

            For i0 = BinaryResources.GetInt(1) To nslice
                MYSB.MobilisedRatios(i0) = BinaryResources.GetDouble(86)
                MYSB.SafetyFactors(i0) = BinaryResources.GetDouble(86)
                MYSB.SlipAngles(i0) = BinaryResources.GetDouble(309)
                MYSB.CriticalAngles(i0) = BinaryResources.GetDouble(309)
            Next

            WaterDepth = CASSIE.Layers(BinaryResources.GetInt(0)).EL - Dwater
            CurrentLayer = CASSIE.Nlayers()

            ' Unlike the wedge version, soil properties here come from project.Sleeves, while
            ' LINES is passed only to SetSlices.
            For i = BinaryResources.GetInt(1) To CASSIE.Nlayers()
                FrictionOn = BinaryResources.GetDouble(9)
                Nvar = BinaryResources.GetInt(1)
                If project.Sleeves(CASSIE.Layers(i).SoilTypeIndex).UseInVariation Then
                    Nvar = BinaryResources.GetInt(0)
                End If
                Phi = project.Sleeves(CASSIE.Layers(i).SoilTypeIndex).FrictionAngle
                If project.Sleeves(CASSIE.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            Phi = BinaryResources.GetDouble(8)
                        Case 2
                            If Not project.Sleeves(CASSIE.Layers(i).SoilTypeIndex).IsDrained Then
                                Phi = BinaryResources.GetDouble(8)
                            End If
                    End Select
                End If
                If Phi + Nvar * MYSB.svf < BinaryResources.GetDouble(8) Then
                    FrictionOn = BinaryResources.GetDouble(8)
                End If
                Ko(i) = BinaryResources.GetDouble(9) - Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                Ka(i) = (BinaryResources.GetDouble(9) - Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((Phi + FrictionOn * MYSB.svf) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            Next

            CurrentLayer = BinaryResources.GetInt(1)
            SigmaMax = BinaryResources.GetDouble(8)
            SigmaV(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            SigmaVside(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            SigmaV(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            PhiRad(BinaryResources.GetInt(1)) = project.Sleeves(CASSIE.Layers(BinaryResources.GetInt(1)).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            If WaterDepth < BinaryResources.GetDouble(8) Then
                SigmaV(BinaryResources.GetInt(1)) = Math.Abs(GamaWater * WaterDepth)
            End If

            For i = BinaryResources.GetInt(1) To nslice

                iWU = CASSIE.Layers(CurrentLayer).SoilTypeIndex

                Try
                    If MYSB.EL(i) < CASSIE.Layers(CurrentLayer + BinaryResources.GetInt(0)).EL Then
                        CurrentLayer += BinaryResources.GetInt(0)
                    End If
                Catch ex As Exception
                End Try

                If CurrentLayer > CASSIE.Nlayers() Then
                    CurrentLayer = CASSIE.Nlayers()
                End If

                If project.Sleeves(iWU).UseInVariation Then
                    Nvar2 = BinaryResources.GetInt(0)
                Else
                    Nvar2 = BinaryResources.GetInt(1)
                End If

                PhiRad(i) = project.Sleeves(iWU).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Csoil(i) = project.Sleeves(iWU).Cohesion * Bor.ProjectInfo.w

                If project.Sleeves(iWU).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            PhiRad(i) = BinaryResources.GetDouble(8)
                            Csoil(i) = project.Sleeves(iWU).UndrainedShearStrength * Bor.ProjectInfo.w
                        Case 2
                            If Not project.Sleeves(iWU).IsDrained Then
                                PhiRad(i) = BinaryResources.GetDouble(8)
                                Csoil(i) = project.Sleeves(iWU).UndrainedShearStrength * Bor.ProjectInfo.w
                            End If
                    End Select
                End If

                If MYSB.EL(i) <= Dwater Then
                    Gama = project.Sleeves(iWU).UnitWeightTotal + MYSB.svG * Nvar2
                Else
                    Gama = project.Sleeves(iWU).UnitWeightDry + MYSB.svG * Nvar2
                End If

                Gama = Math.Max(Gama, BinaryResources.GetDouble(8)) * Bor.ProjectInfo.v
                SigmaV(i) = SigmaV(i - BinaryResources.GetInt(0)) + Gama * (MYSB.EL(i - BinaryResources.GetInt(0)) - MYSB.EL(i))

                Uslurry = BinaryResources.GetDouble(8)
                If MYSB.EL(i) <= Dwater Then
                    Uslurry = Bor.Walls(BinaryResources.GetInt(1)).GroundWater.Height * (Dwater - MYSB.EL(i)) * Bor.ProjectInfo.v
                End If

                SigmaVeff(i) = SigmaV(i) - Uslurry
                SigmaVside(i) = SigmaV(i) - Uslurry

                If project.Sleeves(iWU).UseInVariation Then
                    Nvar = BinaryResources.GetInt(0)
                Else
                    Nvar = BinaryResources.GetInt(1)
                End If

                Csl = project.Sleeves(iWU).Cohesion

                If project.Sleeves(iWU).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Bor.Stages(MYSB.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            PhiRad(i) = BinaryResources.GetDouble(8)
                            Csoil(i) = project.Sleeves(iWU).UndrainedShearStrength
                        Case 2
                            If Not project.Sleeves(iWU).IsDrained Then
                                PhiRad(i) = BinaryResources.GetDouble(8)
                                Csoil(i) = project.Sleeves(iWU).UndrainedShearStrength
                            End If
                    End Select
                End If

                Pactive(i) = SigmaVeff(i) * Ka(CurrentLayer) - BinaryResources.GetDouble(11) * (Csl + Nvar * MYSB.svc) * Bor.ProjectInfo.w * Ka(CurrentLayer) ^ BinaryResources.GetDouble(17)

                If MYSB.UseActive2D Then
                    Select Case MYSB.UseCustomQ
                        Case False
                            Pactive(i) = Pactive(i) + MYSB.Surcharge * Ka(CurrentLayer)
                            Pcustom(i) = BinaryResources.GetDouble(8)
                        Case True
                            Pcustom(i) = BinaryResources.GetDouble(8)
                            Pactive(i) = Pactive(i) + Pcustom(i)
                    End Select
                End If

                Pactive(i) = Math.Max(Pactive(i), BinaryResources.GetDouble(8))

                ' The SigmaMax band here is Dtrench - Lslice, so the top Lslice of depth sets the
                ' cap instead of a caller-supplied elevation.
                If MYSB.EL(i) - MYSB.EL(nslice) > MYSB.Dtrench - Lslice Then
                    SigmaMax = SigmaVeff(i)
                End If

            Next

            FrictionOn = BinaryResources.GetDouble(9)

            For i = BinaryResources.GetInt(1) To nslice
                If SigmaVeff(i) > SigmaMax Then
                    SigmaVeff(i) = SigmaMax
                End If
            Next

            ActiveForce = BinaryResources.GetDouble(8)

            For iRow = BinaryResources.GetInt(1) To nslice

                ' The slip line starts at the face, at the depth being checked. This point stays
                ' fixed while the angle varies.
                SlipLine.Points(BinaryResources.GetInt(0)).Y = MYSB.EL(iRow)
                SlipLine.Points(BinaryResources.GetInt(0)).X = MYSB.X

                Depth = MYSB.EL(BinaryResources.GetInt(1)) - MYSB.EL(iRow)

                If SlurryDs >= BinaryResources.GetDouble(8) Then
                    SlurryForce = SlurryWeight * (Depth - SlurryDs) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11) * Lslice
                ElseIf SlurryDs < BinaryResources.GetDouble(8) Then
                    SlurryForce = SlurryWeight * (Depth - SlurryDs) * (BinaryResources.GetDouble(11) * MYSB.EL(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(11) * SlurryDs + Depth) / BinaryResources.GetDouble(11) * Lslice
                End If

                If Depth <= SlurryDs Then
                    SlurryForce = BinaryResources.GetDouble(8)
                End If

                CurrentLayer = BinaryResources.GetInt(1)
                k = BinaryResources.GetInt(1)
                TanSum = BinaryResources.GetDouble(8)

                For k = BinaryResources.GetInt(1) To iRow
                    Try
                        If MYSB.EL(k) < CASSIE.Layers(CurrentLayer + BinaryResources.GetInt(0)).EL Then
                            CurrentLayer += BinaryResources.GetInt(0)
                        End If
                    Catch ex As Exception
                    End Try

                    If CurrentLayer > CASSIE.Nlayers() Then
                        CurrentLayer = CASSIE.Nlayers()
                    End If

                    If project.Sleeves(CASSIE.Layers(CurrentLayer).SoilTypeIndex).UseInVariation Then
                        Nvar2 = BinaryResources.GetInt(0)
                    Else
                        Nvar2 = BinaryResources.GetInt(1)
                    End If

                    Phi = project.Sleeves(CASSIE.Layers(CurrentLayer).SoilTypeIndex).FrictionAngle + Nvar2 * MYSB.svf
                    If Phi > BinaryResources.GetDouble(8) Then
                        TanSum += (MYSB.EL(k - BinaryResources.GetInt(0)) - MYSB.EL(k)) * Math.Tan(Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    End If
                Next

                FSmin = BinaryResources.GetDouble(614)
                FSbaseMin = BinaryResources.GetDouble(614)

                ActiveForce += (Pactive(iRow) + Pactive(iRow - BinaryResources.GetInt(0))) * (MYSB.EL(iRow - BinaryResources.GetInt(0)) - MYSB.EL(iRow)) * MYSB.Ls / BinaryResources.GetDouble(11)
                ExtraForce = BinaryResources.GetDouble(8)

                TetaStart = Math.Min(TetaStart, BinaryResources.GetDouble(309))
                TetaEnd = Math.Min(TetaEnd, BinaryResources.GetDouble(317))
                ' Trial angles here also start no lower than GetDouble(85).
                TetaStart = Math.Max(TetaStart, BinaryResources.GetDouble(85))

                For Teta = CInt(TetaStart) To CInt(TetaEnd)

                    SideFriction = BinaryResources.GetDouble(8)
                    SideCohesion = BinaryResources.GetDouble(8)
                    SideSurcharge = BinaryResources.GetDouble(8)
                    BaseCohesion = BinaryResources.GetDouble(8)

                    If Depth > WaterDepth Then
                        If WaterDepth >= BinaryResources.GetDouble(8) Then
                            WaterForce = (Depth - WaterDepth) ^ BinaryResources.GetDouble(11) * GamaWater / (BinaryResources.GetDouble(11) * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * Lslice
                        End If
                        If WaterDepth < BinaryResources.GetDouble(8) Then
                            WaterForce = (BinaryResources.GetDouble(11) * Depth - BinaryResources.GetDouble(11) * WaterDepth + Depth) * (Depth - WaterDepth) * GamaWater / (BinaryResources.GetDouble(11) * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * Lslice
                        End If
                        WaterForceSin = WaterForce * Math.Sin(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        WaterForceCos = WaterForce * Math.Cos(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    End If

                    ' Horizontal offset for a vertical rise of GetDouble(3) at the trial angle. It
                    ' gives the line its direction for the intersection search.
                    Xoffset = BinaryResources.GetDouble(3) / Math.Tan(Teta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                    ' Fills the second point of the slip line with the intersection of that
                    ' direction with the stage surface.
                    StageArrayUtils.Find_Line_StageIntersection(CBool(BinaryResources.GetInt(1)), SlipLine.Points(BinaryResources.GetInt(0)).X, SlipLine.Points(BinaryResources.GetInt(0)).Y, Xoffset, Bor.Walls(BinaryResources.GetInt(1)).Stages(MyStageLocal), SlipLine.Points(BinaryResources.GetInt(1)).X, SlipLine.Points(BinaryResources.GetInt(1)).Y)

                    ' Cuts the soil above the slip line into slices of width Dslice, using this
                    ' section's stage, wall, soil list and custom-line mode.
                    Analysis.SetSlices(MyStageLocal, -1, Bor, CASSIE, LINES, SearchSettings, Pivot, BinaryResources.GetDouble(60), MYSB.Windex, SUclass, CBool(BinaryResources.GetInt(0)), GroundX, GroundY, Bor.UseCustomLineMode, PointA, PointB, LeftLimit, RightLimit, SlipLine, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), Dslice, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project, CBool(BinaryResources.GetInt(1)))

                    ' Applies loads over the panel length centred on Y, from Y - Ls /
                    ' GetDouble(11) to Y + Ls / GetDouble(11).
                    Analysis.Qy_Slice(MyStageLocal, MYSB.Y - MYSB.Ls / BinaryResources.GetDouble(11), MYSB.Y + MYSB.Ls / BinaryResources.GetDouble(11), Analysis, SearchSettings, Bor, SUclass, -1, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), CBool(BinaryResources.GetInt(1)), Pivot, project)

                    ' Adds the uniform surcharge over each slice width and sets the load to act
                    ' with inclination GetDouble(8). SetSumFy must run after these changes so the
                    ' slice's vertical sum includes them.
                    For s = BinaryResources.GetInt(1) To Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                        Analysis.Slices(s).ExternalLoad += Analysis.Slices(s).DeltaX * Q
                        Analysis.Slices(s).ForceInclination = BinaryResources.GetDouble(8)
                        Analysis.Slices(s).SetSumFy()
                    Next

                    CurrentLayer = BinaryResources.GetInt(1)
                    SideCohesion = BinaryResources.GetDouble(8)
                    SideFriction = BinaryResources.GetDouble(8)
                    SideSurcharge = BinaryResources.GetDouble(8)
                    BaseCohesion = BinaryResources.GetDouble(8)

                    ' SideCohesion and SideFriction are reset just before this call and read
                    ' afterwards in Resistance. Its return value is replaced at the
                    ' normal-reaction step.
                    NormalSum = Analysis.IntegrateSideResistance(CBool(BinaryResources.GetInt(0)), SigmaMax, Cfactor, CBool(BinaryResources.GetInt(1)), SideCohesion, SideFriction)
                    BaseCohesion = Analysis.IntegrateBaseCohesion(Ls)

                    ' Each slice's bottom water force and base shear from the slurry are set
                    ' before the normal reactions and base friction are integrated over the
                    ' slices.
                    For s = BinaryResources.GetInt(1) To Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                        Analysis.Slices(s).BottomWaterForce = BinaryResources.GetDouble(8)
                        Analysis.Slices(s).BaseShearForce = Analysis.Slices(s).FluidForceAtBase(SlurryTop, SlurryWeight, Lslice)
                    Next

                    NormalSum = Analysis.IntergrateAndCalculateNormalReactions(Ls)
                    BaseFriction = Analysis.IntegrateBaseFrictionalResistance(Ls)
                    DrivingForce = Analysis.IntegrateDrivingForcesInSliceDirection(Ls)
                    ' The net water-minus-slurry push is added, resolved by the cosine of the base
                    ' angle of slice GetInt(1).
                    DrivingForce += (WaterForceCos - SlurryForce) * Math.Cos(Analysis.Slices(BinaryResources.GetInt(1)).BaseAngle)

                    ' Same safety-factor form as the wedge version, with base friction from the
                    ' slices in place of the fluid friction.
                    Resistance = BinaryResources.GetDouble(11) * SideCohesion + BinaryResources.GetDouble(11) * SideSurcharge + BinaryResources.GetDouble(11) * SideFriction + BaseFriction + BaseCohesion
                    Dim BaseResistance As Double = BaseFriction + BaseCohesion
                    FS = Resistance / DrivingForce
                    FSbase = BaseResistance / DrivingForce

                    ' Records the governing components with the same array mapping, except
                    ' NormalReactions, which takes the integrated normal sum.
                    If FS < FSmin Then
                        MYSB.NormalForces(iRow) = BaseCohesion
                        MYSB.SlipForces(iRow) = DrivingForce
                        MYSB.WaterForces(iRow) = SlurryForce
                        MYSB.SliceLengths(iRow) = WaterForce
                        MYSB.NormalReactions(iRow) = NormalSum
                        MYSB.DrivingForces(iRow) = SideCohesion
                        MYSB.UpliftForces(iRow) = SideSurcharge
                        MYSB.BaseForces(iRow) = SideFriction
                        MYSB.TotalForces(iRow) = Resistance
                        MYSB.ShearResistances(iRow) = BaseFriction
                        MYSB.SafetyFactors(iRow) = FS
                        MYSB.SlipAngles(iRow) = Teta
                        FSmin = FS
                        Line = Math.Round(MYSB.EL(iRow), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62720) & Math.Round(FS, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62720) & Math.Round(Teta, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62720) & Math.Round(SlurryForce / ForceUnit, BinaryResources.GetInt(0))
                        Line = Line & TextDecoder.Decode("", 62720) & Math.Round(Resistance / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62720) & Math.Round(NormalForce / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62720) & Math.Round(Qforce / ForceUnit, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62720) & Math.Round(WaterForce / ForceUnit, BinaryResources.GetInt(0))
                    End If

                    If FSbase < FSbaseMin Then
                        If Not MYSB.UseActive2D Then
                            MYSB.MobilisedRatios(iRow) = FSbase
                        End If
                        FSbaseMin = FSbase
                        MYSB.CriticalAngles(iRow) = Teta
                    End If

                    If MYSB.UseActive2D Then
                        If Not MYSB.UseFSNoWater Then
                            Try
                                Denominator = ExtraForce + ActiveForce + WaterForceCos
                                Denominator = Math.Max(Denominator, BinaryResources.GetDouble(9))
                                Ratio = SlurryForce / Denominator
                                Ratio = Math.Min(Ratio, BinaryResources.GetDouble(85))
                                MYSB.MobilisedRatios(iRow) = Ratio
                            Catch ex As Exception
                                MYSB.MobilisedRatios(iRow) = BinaryResources.GetDouble(85)
                            End Try
                        Else
                            Try
                                Denominator = ExtraForce + ActiveForce
                                Denominator = Math.Max(Denominator, BinaryResources.GetDouble(9))
                                Ratio = (SlurryForce - WaterForceCos) / Denominator
                                Ratio = Math.Min(Ratio, BinaryResources.GetDouble(85))
                                MYSB.MobilisedRatios(iRow) = Ratio
                            Catch ex As Exception
                                MYSB.MobilisedRatios(iRow) = BinaryResources.GetDouble(85)
                            End Try
                        End If
                    End If

                Next

                ' One line per depth with the governing row, followed by the mobilised-ratio row
                ' when that mode is on, as in the wedge version.
                Table2 = Table2 & Line & TextDecoder.Decode("", 58962)

                If MYSB.UseActive2D Then
                    Table = Table & Math.Round(MYSB.EL(iRow), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62720) & Math.Round(MYSB.MobilisedRatios(iRow), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62720) & Math.Round(SlurryForce / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1)) & TextDecoder.Decode("", 62720) & Math.Round(ActiveForce / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1))
                    Table = Table & TextDecoder.Decode("", 62720) & Math.Round(WaterForceCos / (ForceUnit * MYSB.Ls), BinaryResources.GetInt(1)) & TextDecoder.Decode("", 62720) & Math.Round(Pcustom(iRow) / ForceUnit, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58962)
                End If

                ' Same narrowing of the angle window as the wedge version, driven by StartAminus
                ' and StartAplus.
                If MYSB.IntelligentSearch And iRow > BinaryResources.GetInt(1) Then
                    TetaStart = Math.Min(MYSB.SlipAngles(iRow), MYSB.CriticalAngles(iRow)) - Aminus
                    TetaStart = Math.Max(BinaryResources.GetDouble(9), TetaStart)
                    TetaEnd = Math.Max(MYSB.SlipAngles(iRow), MYSB.CriticalAngles(iRow)) + Aplus
                    TetaEnd = Math.Max(BinaryResources.GetDouble(195), TetaEnd)
                End If

            Next

            ' Headings are added to the front and the surface slot reset, as in the wedge version.
            Table2 = TextDecoder.Decode("", 58514) & Table2
            Table = TextDecoder.Decode("", 58514) & Table

            MYSB.MobilisedRatios(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.SafetyFactors(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.SlipAngles(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            MYSB.CriticalAngles(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

        End Sub

        Public Function VerticalSurcharge(ByVal RadTAo90 As Double, ByVal QQ As Double, ByVal wAC As Double)

            Dim D As Double

            Return D

        End Function

        ''' <summary>
        ''' Arrays do not override Equals, so this is true only when A and B are the same array
        ''' object. Contents are not compared, and A must not be Nothing.
        ''' </summary>
        Public Function CompareSlurryCombs(ByVal A() As SlurryCombination, ByVal B() As SlurryCombination) As Boolean

            Return A.Equals(B)

        End Function

        ''' <summary>
        ''' Prints a grid with one column per input and one row per case. The grid is filled as text
        ''' first, then drawn box by box. The return value is the height used, so the caller can
        ''' place the next block below it.
        ''' </summary>
        Public Function PrintSlurryCombinations(ByVal sbs() As SlurryCombination, ByVal X1 As Integer, ByVal y1 As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef UserUnitsX As ProjectInfoHelper.ProjectInfo2) As Integer

            Dim Lamax As Integer

            ' The row bound is the case bound plus GetInt(3), so data row i shows sbs(i -
            ' GetInt(3)) and every case gets exactly one row.
            Lamax = sbs.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(3)

            Dim i As Integer

            Dim FontSize As Integer = BinaryResources.GetInt(25)
            Dim yPos As Double = y1
            Dim xStart As Double = X1

            Dim myfont As Font = New Font(TextDecoder.Decode("", 60544), FontSize, CType(BinaryResources.GetInt(0), FontStyle))

            Dim myPen As Pen = New Pen(Drawing.Color.Black)

            Dim z, yTop, l, h As Single
            Dim yb As Single
            Dim i1, k As Integer

            Dim Contenuto As String

            Dim myBrush As Drawing.SolidBrush

            myBrush = New Drawing.SolidBrush(Drawing.Color.Black)

            Dim myBrushBACKGROUND As Drawing.SolidBrush

            myBrushBACKGROUND = New Drawing.SolidBrush(Drawing.Color.Black)

            ' Column-major text grid: the first index picks the column and the second the row.
            ' Rows GetInt(0) and GetInt(1) hold the two header lines.
            Dim Sa(BinaryResources.GetInt(26) - 1, Lamax) As String
            Dim xText As Integer
            Dim length(BinaryResources.GetInt(26) - 1) As Integer

            Sa(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57670)
            Sa(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62663)
            Sa(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59863)
            Sa(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59866)
            Sa(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59771)
            Sa(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60782)
            Sa(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59833)
            Sa(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60554)
            Sa(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59884)
            Sa(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58657)
            Sa(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60882)
            Sa(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58299)
            Sa(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59325)
            Sa(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58721)

            ' Unit labels are filled only for UnitSystem GetInt(0) and GetInt(3); for other
            ' systems that header row is left empty.
            If UserUnitsX.UnitSystem = BinaryResources.GetInt(0) Then

                Sa(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58410)
                Sa(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58410)

                Sa(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58453)
                Sa(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58453)
                Sa(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58453)
                Sa(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58453)
                Sa(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60350)
                Sa(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57538)
                Sa(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60207)
                Sa(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62167)
                Sa(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61756)
                Sa(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57538)
                Sa(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60350)
                Sa(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58453)

            ElseIf UserUnitsX.UnitSystem = BinaryResources.GetInt(3) Then

                Sa(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58410)
                Sa(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58410)

                Sa(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58925)
                Sa(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58925)
                Sa(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58925)
                Sa(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58925)
                Sa(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57997)
                Sa(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58725)
                Sa(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60207)
                Sa(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62167)
                Sa(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61756)
                Sa(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58725)
                Sa(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57997)
                Sa(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58925)

            End If

            For i = BinaryResources.GetInt(3) To Lamax

                Sa(BinaryResources.GetInt(0), i) = CStr(i - BinaryResources.GetInt(3))

                Sa(BinaryResources.GetInt(3), i) = CStr(sbs(i - BinaryResources.GetInt(3)).BoringN)

                Sa(BinaryResources.GetInt(2), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Ls, BinaryResources.GetInt(3)))
                Sa(BinaryResources.GetInt(15), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).W, BinaryResources.GetInt(3)))
                Sa(BinaryResources.GetInt(16), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Dtrench, BinaryResources.GetInt(3)))
                Sa(BinaryResources.GetInt(17), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Dslurry, BinaryResources.GetInt(3)))
                Sa(BinaryResources.GetInt(18), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Gsl + sbs(i - BinaryResources.GetInt(3)).svGSL, BinaryResources.GetInt(3)))

                ' The surcharge and load-index columns exclude each other: with UseCustomQ the
                ' load index is shown and the surcharge cell gets fixed text, and the reverse
                ' otherwise.
                If sbs(i - BinaryResources.GetInt(3)).UseCustomQ Then
                    Sa(BinaryResources.GetInt(19), i) = TextDecoder.Decode("", 61587)
                Else
                    Sa(BinaryResources.GetInt(19), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Surcharge, BinaryResources.GetInt(3)))
                End If

                If sbs(i - BinaryResources.GetInt(3)).UseCustomQ Then
                    Sa(BinaryResources.GetInt(20), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Qindex, BinaryResources.GetInt(1)))
                Else
                    Sa(BinaryResources.GetInt(20), i) = TextDecoder.Decode("", 61587)
                End If

                Sa(BinaryResources.GetInt(21), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).Cred, BinaryResources.GetInt(2)))

                Sa(BinaryResources.GetInt(22), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).svf, BinaryResources.GetInt(3)))

                Sa(BinaryResources.GetInt(23), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).svc, BinaryResources.GetInt(3)))
                Sa(BinaryResources.GetInt(24), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).svG, BinaryResources.GetInt(3)))
                ' Water depth below the surface, taken as the first elevation slot minus WaterEL.
                ' The case's EL must already be allocated.
                Sa(BinaryResources.GetInt(25), i) = CStr(Math.Round(sbs(i - BinaryResources.GetInt(3)).EL(BinaryResources.GetInt(1)) - sbs(i - BinaryResources.GetInt(3)).WaterEL, BinaryResources.GetInt(3)))

            Next

            ' Each column width grows with the length of its header text, times GetDouble(615)
            ' plus GetDouble(96).
            length(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
            For i1 = BinaryResources.GetInt(0) To BinaryResources.GetInt(25)
                length(i1) = CInt(Sa(i1, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(615) + BinaryResources.GetDouble(96))
            Next

            e.Graphics.DrawString(TextDecoder.Decode("", 61939), myfont, myBrush, X1, y1)

            yPos += BinaryResources.GetDouble(288)

            z = CSng(xStart)
            k = CInt(xStart)

            length(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)
            ' Column boxes are placed left to right, each starting where the previous width ends,
            ' so k accumulates the widths.
            For i1 = BinaryResources.GetInt(0) To BinaryResources.GetInt(25)
                l = length(i1)
                h = BinaryResources.GetFloat(16)
                k += length(i1 - BinaryResources.GetInt(0))
                z = k
                yTop = CSng(yPos)

                e.Graphics.DrawRectangle(myPen, z, yTop, l, h)

                myfont = New Font(TextDecoder.Decode("", 60544), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(3), FontStyle))
                xText = CInt(z + l / BinaryResources.GetFloat(2) - Sa(i1, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(101))
                e.Graphics.DrawString(Sa(i1, BinaryResources.GetInt(1)), myfont, myBrush, xText, CSng(yPos + BinaryResources.GetDouble(85)))

                myfont = New Font(TextDecoder.Decode("", 60544), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))

                xText = CInt(z + l / BinaryResources.GetFloat(2) - Sa(i1, BinaryResources.GetInt(0)).Length * BinaryResources.GetDouble(101))
                e.Graphics.DrawString(Sa(i1, BinaryResources.GetInt(0)), myfont, myBrush, xText, CSng(yPos + BinaryResources.GetDouble(288)))

                ' Data rows are spaced GetInt(42) apart below the header box, and each cell's text
                ' is centred using its length.
                For i = BinaryResources.GetInt(3) To Lamax

                    yb = yTop + h + BinaryResources.GetInt(42) * (i - BinaryResources.GetInt(3))

                    e.Graphics.DrawRectangle(myPen, z, yb, l, BinaryResources.GetFloat(17))

                    xText = CInt(z + l / BinaryResources.GetFloat(2) - Sa(i1, i).Length * BinaryResources.GetInt(2))
                    e.Graphics.DrawString(Sa(i1, i), myfont, myBrush, xText, yb + BinaryResources.GetFloat(3))
                Next

            Next

            ' Only the first case's flags decide whether the closing notes are printed; the notes
            ' go below the last row drawn.
            If sbs(BinaryResources.GetInt(1)).UseActive2D Then
                myfont = New Font(TextDecoder.Decode("", 60544), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
                Contenuto = TextDecoder.Decode("", 58546)

                yb += BinaryResources.GetFloat(17)
                e.Graphics.DrawString(Contenuto, myfont, myBrush, CSng(xStart), yb)
            End If

            If sbs(BinaryResources.GetInt(1)).UseFSNoWater Then

                myfont = New Font(TextDecoder.Decode("", 60544), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
                Contenuto = TextDecoder.Decode("", 57986)

                yb += BinaryResources.GetFloat(17)

                e.Graphics.DrawString(Contenuto, myfont, myBrush, CSng(xStart), yb)

                h += BinaryResources.GetFloat(17)

            End If

            ' Height of the header box plus GetInt(42) per row bound plus GetFloat(17). Printing
            ' the UseFSNoWater note adds GetFloat(17) to h.
            Return CInt(h + BinaryResources.GetInt(42) * Lamax + BinaryResources.GetFloat(17))

        End Function

        ''' <summary>
        ''' Scans str from pos1 to pos2 for the first character of Caratterewanted and returns the
        ''' text from pos1 up to it. The trimmed form stops just before the match and the other form
        ''' is GetInt(0) longer. Any index error or a missing match gives an empty string.
        ''' </summary>
        Public Function GetTextToChar2(ByVal str As String, ByVal pos1 As Integer, ByVal pos2 As Integer, ByVal Caratterewanted As String, ByVal DeleteLastLinefeedForThisString As Boolean) As String
            Dim i As Integer
            Dim k As Integer
            Dim T As String

            Try
                For i = pos1 To pos2

                    ' Asc looks only at the first character of each string, so a longer
                    ' Caratterewanted matches on its first character alone.
                    Dim i0 As Integer = Asc(str.Substring(i, BinaryResources.GetInt(0)))
                    Dim i1 As Integer = Asc(Caratterewanted)

                    Try

                        Dim ok1 As String = str.Substring(i, BinaryResources.GetInt(0))
                        Dim ok2 As String = str.Substring(i + BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                    Catch

                    End Try

                    If i0 = i1 Then
                        k = i
                        ' For "ab;cd" with pos1 0 and the match at k = 2, the trimmed result is
                        ' "ab".
                        If DeleteLastLinefeedForThisString Then
                            T = str.Substring(pos1, k - pos1)
                            Return T
                        End If
                        T = str.Substring(pos1, k + BinaryResources.GetInt(0) - pos1)
                        Return T
                    End If
                Next

                T = ""
            Catch
                T = ""
            End Try

            Return T

        End Function

        ''' <summary>
        ''' Fills Sa with the per-depth results of one case, as text, after an optional two-row
        ''' header. The columns follow the array mapping noted at the field declarations, so they
        ''' are labelled by content, not by array name.
        ''' </summary>
        Public Sub GenerateFSTHtable(ByRef Sbs As SlurryCombination, ByRef Sa(,) As String, ByRef includeHeaders As Boolean, ByRef UserUnit As ProjectInfoHelper.ProjectInfo2)

            Dim i, Lamax, myI2 As Integer

            ' A case that was never analysed has no EL array. The bound then becomes -1, leaving
            ' only the header rows.
            Try

                Lamax = Sbs.EL.GetUpperBound(BinaryResources.GetInt(1))

            Catch ex As Exception
                Lamax = -1
            End Try

            ' Data rows begin GetInt(3) slots after the result index, below the header rows.
            myI2 = Lamax + BinaryResources.GetInt(3)
            ReDim Sa(BinaryResources.GetInt(25) - 1, myI2)

            If includeHeaders Then
                Sa(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57739)
                Sa(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60290)
                Sa(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60290)
                Sa(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63132)
                Sa(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62925)
                Sa(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61674)
                Sa(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61342)
                Sa(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57455)

                Sa(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63426)
                Sa(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58692)
                Sa(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57689)
                Sa(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63659)
                Sa(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63714)
                Sa(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59070)

                Sa(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Panel & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62554)
                Sa(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61666)

                Sa(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59041)
                Sa(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59041)
                Sa(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)

                Sa(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)
                Sa(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63458) & UserUnit.Material & TextDecoder.Decode("", 59390)

            End If

            ' Each result slot from GetInt(1) to the bound is rounded and written into its shifted
            ' row.
            If Lamax >= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Lamax

                    myI2 = i + BinaryResources.GetInt(3)
                    Sa(BinaryResources.GetInt(1), myI2) = CStr(Math.Round(Sbs.EL(i), BinaryResources.GetInt(2)))

                    Sa(BinaryResources.GetInt(0), myI2) = CStr(Math.Round(Sbs.SafetyFactors(i), BinaryResources.GetInt(2)))
                    Sa(BinaryResources.GetInt(3), myI2) = CStr(Math.Round(Sbs.MobilisedRatios(i), BinaryResources.GetInt(2)))

                    Sa(BinaryResources.GetInt(2), myI2) = CStr(Math.Round(Sbs.SlipAngles(i), BinaryResources.GetInt(3)))
                    Sa(BinaryResources.GetInt(15), myI2) = CStr(Math.Round(Sbs.CriticalAngles(i), BinaryResources.GetInt(3)))

                    Sa(BinaryResources.GetInt(16), myI2) = CStr(Math.Round(Sbs.DrivingForces(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(17), myI2) = CStr(Math.Round(Sbs.UpliftForces(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(18), myI2) = CStr(Math.Round(Sbs.NormalForces(i), BinaryResources.GetInt(1)))

                    Sa(BinaryResources.GetInt(19), myI2) = CStr(Math.Round(Sbs.ShearResistances(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(20), myI2) = CStr(Math.Round(Sbs.NormalReactions(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(21), myI2) = CStr(Math.Round(Sbs.WaterForces(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(22), myI2) = CStr(Math.Round(Sbs.SliceLengths(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(23), myI2) = CStr(Math.Round(Sbs.TotalForces(i), BinaryResources.GetInt(1)))
                    Sa(BinaryResources.GetInt(24), myI2) = CStr(Math.Round(Sbs.SlipForces(i), BinaryResources.GetInt(1)))

                Next
            End If
        End Sub

        ''' <summary>
        ''' Converts one case between unit systems. Lengths are scaled by L, unit weights by
        ''' Gravity, and surcharge and cohesion variation by CohesionCoefficient. Top, X, Y,
        ''' SlurryEL, WaterEL and svDslurry are not changed here.
        ''' </summary>
        Public Sub ModifyUnits_TrenchComb(ByRef sb As SlurryCombination, ByVal factors As UnitConversions.UnitConversion, ByVal RoundForSolverSolution As Boolean)

            sb.Dslurry *= factors.L

            sb.Dtrench *= factors.L

            ' EL may be unallocated; the exception from reading its bound is swallowed and the
            ' elevations are left alone.
            Try
                For i As Integer = BinaryResources.GetInt(1) To sb.EL.GetUpperBound(BinaryResources.GetInt(1))
                    sb.EL(i) *= factors.L
                Next
            Catch ex As Exception

            End Try

            sb.Gsl *= factors.Gravity
            sb.Ls *= factors.L
            sb.Surcharge *= factors.CohesionCoefficient
            sb.svc *= factors.CohesionCoefficient
            sb.svG *= factors.Gravity
            sb.svGSL *= factors.Gravity
            sb.svW *= factors.L
            sb.W *= factors.L

            ' Optional rounding to the target system's decimals: h for lengths, k for unit
            ' weights, p for pressures.
            If RoundForSolverSolution Then

                sb.Dslurry = Math.Round(sb.Dslurry, factors.h)

                sb.Dtrench = Math.Round(sb.Dtrench, factors.h)

                Try

                    For i As Integer = BinaryResources.GetInt(1) To sb.EL.GetUpperBound(BinaryResources.GetInt(1))
                        sb.EL(i) = Math.Round(sb.EL(i), factors.h)
                    Next
                Catch ex As Exception

                End Try

                sb.Gsl = Math.Round(sb.Gsl, factors.k)
                sb.Ls = Math.Round(sb.Ls, factors.h)
                sb.Surcharge = Math.Round(sb.Surcharge, factors.p)
                sb.svc = Math.Round(sb.svc, factors.p)
                sb.svG = Math.Round(sb.svG, factors.k)
                sb.svGSL = Math.Round(sb.svGSL, factors.k)
                sb.svW = Math.Round(sb.svW, factors.h)
                sb.W = Math.Round(sb.W, factors.h)

            End If

        End Sub

        ''' <summary>
        ''' Rescales a graph's vertical axis to the new length unit and relabels it with the panel
        ''' unit. Rounding uses the same length decimals as the case fields.
        ''' </summary>
        Public Sub ModifyUnits_GraphAxis(ByRef graph As GraphDrawing2.GraphSettings, ByVal factors As UnitConversions.UnitConversion, ByVal unit As ProjectInfoHelper.ProjectInfo2, ByVal RoundForSolverSolution As Boolean)

            graph.YLabel = TextDecoder.Decode("", 59596) & unit.Panel

            graph.Ymax *= factors.L
            graph.Ymin *= factors.L

            graph.Offset *= factors.L
            graph.Spacing *= factors.L

            If RoundForSolverSolution Then

                graph.Ymax = Math.Round(graph.Ymax, factors.h)
                graph.Ymin = Math.Round(graph.Ymin, factors.h)
                graph.Offset = Math.Round(graph.Offset, factors.h)
                graph.Spacing = Math.Round(graph.Spacing, factors.h)
            End If

        End Sub

        ''' <summary>
        ''' Removes the case at deleteindex by copying each later case one slot down and then
        ''' shrinking the array by ReDim Preserve. Any exception is swallowed, leaving the array as
        ''' it was at that point.
        ''' </summary>
        Public Sub EraseComb(ByRef sbs() As SlurryCombination, ByRef deleteindex As Integer)

            Try

                Dim Lamax As Integer

                Dim i As Integer

                Lamax = sbs.GetUpperBound(BinaryResources.GetInt(1))

                ' A single-slot array becomes Nothing instead of an empty array.
                If Lamax = 0 Then
                    sbs = Nothing
                    Exit Sub

                End If

                If deleteindex < Lamax Then

                    For i = deleteindex To Lamax - BinaryResources.GetInt(0)

                        ' Copy moves only the input settings, so names, elevations and results
                        ' stay with their old slots after the shift.
                        Copy(sbs(i + BinaryResources.GetInt(0)), sbs(i))

                    Next

                End If

                ReDim Preserve sbs(Lamax - BinaryResources.GetInt(0))

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Writes the array as one element: an attribute, the upper bound, then one child per case
        ''' tagged with its index. A missing array is written with bound -1 and no children.
        ''' </summary>
        Public Shared Sub WriteXMLarray(ByRef wn As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef Pts() As SlurryCombination)

            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 62638), TextDecoder.Decode("", 58635))

            Dim l As Integer = -1

            If Pts IsNot Nothing Then

                l = Pts.GetUpperBound(BinaryResources.GetInt(1))
            End If

            wn.WriteElementString(TextDecoder.Decode("", 61882), l)

            If l >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To l

                    Pts(i).WriteToXML(wn, TextDecoder.Decode("", 62363), i)

                Next

            End If

            wn.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads what WriteXMLarray wrote. A count element sizes the array, and each record element
        ''' fills the next slot through ReadXML. The count must come before the records, because
        ''' records are placed into the array it created.
        ''' </summary>
        Public Shared Sub ReadXMLarray(ByRef Names As System.Xml.XmlNodeList, ByRef Array() As SlurryCombination)

            Dim l As Integer

            Array = Nothing

            ' Slots are filled in document order starting from slot 0, whatever index the writer
            ' attached.
            Dim r As Integer = -1

            For Each n As System.Xml.XmlNode In Names

                Select Case n.LocalName

                    Case TextDecoder.Decode("", 63498)
                        l = CInt(n.InnerText)
                        ' The array is created only when the count reaches GetInt(1); otherwise it
                        ' stays Nothing.
                        If l >= BinaryResources.GetInt(1) Then
                            ReDim Array(l)
                        End If

                    Case TextDecoder.Decode("", 59137)
                        r += 1
                        If Array(r) Is Nothing Then Array(r) = New SlurryCombination
                        Array(r).ReadXML(n.ChildNodes)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes one case as an element with an ID attribute and one child per field, including
        ''' the print flags and the colour as ARGB. ReadXML matches children by name, so each child
        ''' written needs a matching case there to load back.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 62344), ID)

            wn.WriteElementString(TextDecoder.Decode("", 59447), name)
            wn.WriteElementString(TextDecoder.Decode("", 63422), DivisionCount)
            wn.WriteElementString(TextDecoder.Decode("", 59210), IsActive)
            wn.WriteElementString(TextDecoder.Decode("", 57542), DSindex)

            wn.WriteElementString(TextDecoder.Decode("", 59629), MyStage)
            wn.WriteElementString(TextDecoder.Decode("", 61930), Windex)
            wn.WriteElementString(TextDecoder.Decode("", 61574), MyMesh)

            wn.WriteElementString(TextDecoder.Decode("", 59346), MyColor.ToArgb())

            wn.WriteElementString(TextDecoder.Decode("", 60127), Top)
            wn.WriteElementString(TextDecoder.Decode("", 57651), SlurryEL)
            wn.WriteElementString(TextDecoder.Decode("", 58124), WaterEL)

            wn.WriteElementString(TextDecoder.Decode("", 59845), X)
            wn.WriteElementString(TextDecoder.Decode("", 59119), Y)

            wn.WriteElementString(TextDecoder.Decode("", 57987), SLcombIsCalculated)
            wn.WriteElementString(TextDecoder.Decode("", 60511), IncludeFluidFriction)

            wn.WriteElementString(TextDecoder.Decode("", 63090), BoringN)

            wn.WriteElementString(TextDecoder.Decode("", 59689), svf)
            wn.WriteElementString(TextDecoder.Decode("", 62695), svc)
            wn.WriteElementString(TextDecoder.Decode("", 60251), svW)

            wn.WriteElementString(TextDecoder.Decode("", 59723), svG)
            wn.WriteElementString(TextDecoder.Decode("", 59817), svGSL)
            wn.WriteElementString(TextDecoder.Decode("", 61621), svDslurry)

            wn.WriteElementString(TextDecoder.Decode("", 57683), Dtrench)
            wn.WriteElementString(TextDecoder.Decode("", 63516), Dslurry)
            wn.WriteElementString(TextDecoder.Decode("", 59165), Gsl)

            wn.WriteElementString(TextDecoder.Decode("", 61324), SideCRed)
            wn.WriteElementString(TextDecoder.Decode("", 58746), Me.Surcharge)
            wn.WriteElementString(TextDecoder.Decode("", 58173), Qindex)
            wn.WriteElementString(TextDecoder.Decode("", 61197), UseCustomQ)
            wn.WriteElementString(TextDecoder.Decode("", 62804), Ls)
            wn.WriteElementString(TextDecoder.Decode("", 61966), W)

            wn.WriteElementString(TextDecoder.Decode("", 63545), GelStrength)
            wn.WriteElementString(TextDecoder.Decode("", 61987), UseIncreaseInC_Gel)

            wn.WriteElementString(TextDecoder.Decode("", 57551), IntelligentSearch)
            wn.WriteElementString(TextDecoder.Decode("", 62244), StartAminus)
            wn.WriteElementString(TextDecoder.Decode("", 61922), StartAplus)

            wn.WriteElementString(TextDecoder.Decode("", 59853), UseActive2D)
            wn.WriteElementString(TextDecoder.Decode("", 62313), UseFSNoWater)
            wn.WriteElementString(TextDecoder.Decode("", 61014), UseVerticalSlices)
            wn.WriteElementString(TextDecoder.Decode("", 61375), Cred)
            wn.WriteElementString(TextDecoder.Decode("", 62367), Print2D_Detailed)
            wn.WriteElementString(TextDecoder.Decode("", 62829), Print3D_Detailed)

            wn.WriteElementString(TextDecoder.Decode("", 57746), PrintFS_Enlarged)
            wn.WriteElementString(TextDecoder.Decode("", 57955), PrintTH_Enlarged)

            wn.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Sets fields from child elements by local name. Order does not matter, unknown names are
        ''' ignored and absent ones keep their current values. Text is converted by implicit
        ''' conversion into each field's type.
        ''' </summary>
        Public Sub ReadXML(ByRef Names As System.Xml.XmlNodeList)

            For Each n0 As System.Xml.XmlNode In Names

                Select Case n0.LocalName

                    Case TextDecoder.Decode("", 62924)
                        name = n0.InnerText
                    Case TextDecoder.Decode("", 57777)
                        DivisionCount = n0.InnerText
                    Case TextDecoder.Decode("", 60001)
                        IsActive = n0.InnerText
                    Case TextDecoder.Decode("", 58024)
                        DSindex = n0.InnerText

                    Case TextDecoder.Decode("", 63520)
                        MyStage = n0.InnerText
                    Case TextDecoder.Decode("", 60165)
                        Windex = n0.InnerText

                    Case TextDecoder.Decode("", 60682)
                        MyMesh = n0.InnerText

                    Case TextDecoder.Decode("", 60347)
                        ' The colour is stored as an ARGB integer and rebuilt with Color.FromArgb.
                        MyColor = Drawing.Color.FromArgb(CInt(n0.InnerText))

                    Case TextDecoder.Decode("", 61493)
                        Top = n0.InnerText
                    Case TextDecoder.Decode("", 62975)
                        SlurryEL = n0.InnerText
                    Case TextDecoder.Decode("", 59827)
                        WaterEL = n0.InnerText

                    Case TextDecoder.Decode("", 62257)
                        X = n0.InnerText
                    Case TextDecoder.Decode("", 60611)
                        Y = n0.InnerText

                    Case TextDecoder.Decode("", 58321)
                        SLcombIsCalculated = n0.InnerText
                    Case TextDecoder.Decode("", 62317)
                        IncludeFluidFriction = n0.InnerText

                    Case TextDecoder.Decode("", 63628)
                        BoringN = n0.InnerText

                    Case TextDecoder.Decode("", 60914)
                        svf = n0.InnerText
                    Case TextDecoder.Decode("", 59055)
                        svc = n0.InnerText
                    Case TextDecoder.Decode("", 58310)
                        svW = n0.InnerText

                    Case TextDecoder.Decode("", 60909)
                        svG = n0.InnerText
                    Case TextDecoder.Decode("", 58091)
                        svGSL = n0.InnerText
                    Case TextDecoder.Decode("", 60620)
                        svDslurry = n0.InnerText

                    Case TextDecoder.Decode("", 63421)
                        Dtrench = n0.InnerText
                    Case TextDecoder.Decode("", 58441)
                        Dslurry = n0.InnerText
                    Case TextDecoder.Decode("", 59938)
                        Gsl = n0.InnerText

                    Case TextDecoder.Decode("", 59261)
                        SideCRed = n0.InnerText
                    Case TextDecoder.Decode("", 59455)
                        Me.Surcharge = n0.InnerText
                    Case TextDecoder.Decode("", 61409)
                        Qindex = n0.InnerText
                    Case TextDecoder.Decode("", 57941)
                        UseCustomQ = n0.InnerText
                    Case TextDecoder.Decode("", 63669)
                        Ls = n0.InnerText
                    Case TextDecoder.Decode("", 57550)
                        W = n0.InnerText

                    Case TextDecoder.Decode("", 62363)
                        GelStrength = n0.InnerText
                    Case TextDecoder.Decode("", 59045)
                        UseIncreaseInC_Gel = n0.InnerText

                    Case TextDecoder.Decode("", 63659)
                        IntelligentSearch = n0.InnerText
                    Case TextDecoder.Decode("", 62540)
                        StartAminus = n0.InnerText
                    Case TextDecoder.Decode("", 59723)
                        StartAplus = n0.InnerText

                    Case TextDecoder.Decode("", 60135)
                        UseActive2D = n0.InnerText
                    Case TextDecoder.Decode("", 60343)
                        UseFSNoWater = n0.InnerText
                    Case TextDecoder.Decode("", 63506)
                        UseVerticalSlices = n0.InnerText
                    Case TextDecoder.Decode("", 59376)
                        Cred = n0.InnerText

                    Case TextDecoder.Decode("", 60391)
                        Print2D_Detailed = n0.InnerText

                    Case TextDecoder.Decode("", 63462)
                        Print3D_Detailed = n0.InnerText

                    Case TextDecoder.Decode("", 63499)
                        PrintFS_Enlarged = n0.InnerText

                    Case TextDecoder.Decode("", 63586)
                        PrintTH_Enlarged = n0.InnerText

                End Select

            Next

        End Sub
    End Class

End Module
