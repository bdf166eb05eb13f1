' Models a circular reinforced-concrete pier section and everything built on it: material models,
' the fiber-section text written to the model input file, strain recorders, damage checks, 2D
' drawings and 3D mesh data. Each constructor, load and reloadProperties reads the material
' indices from AppState and derives two concrete laws and one steel law, so geometry and material
' models stay consistent only after one of them runs. A strain plane is recovered from the three
' recorded fiber strains through getPlane, and getStrain, getMinStrain and getDamage then evaluate
' it anywhere on the section. PrintLine(1, …) assumes the caller has already opened file number 1.
' The mesh methods all share one layout: 32 rim vertices followed by a centre vertex.
Imports DeepEx

Public Class ConcreteCircularLORNETIA
    Inherits InelasticSectionLORNETIA
    ''' <summary>
    ''' Not set or read by any method here; CopyMe leaves it at its default in the copy.
    ''' </summary>
    Public type As String = ""
    'identification
    Public Name As String
    ''' <summary>
    ''' Shared drawing surface that both 2D drawing methods reuse; each call redefines and clears it
    ''' before drawing, so no picture state carries over between calls.
    ''' </summary>
    Dim tempgraphics As graphics2dLORNETIA = New graphics2dLORNETIA
    '   Fundamental properties
    Public Diameter As Double
    Public CoverDepth As Double
    ''' <summary>
    ''' Count of longitudinal bars. 0 places no bar fibers and 1 places a single central fiber in
    ''' GenerateSection; the strain loops over bars simply do not run when it is 0.
    ''' </summary>
    Public numbars As Integer
    ''' <summary>
    ''' Area of one longitudinal bar, not the total; longD is always derived from it as 2·√(A/π),
    ''' e.g. 730 gives about 30.5.
    ''' </summary>
    Public longArea As Double
    ''' <summary>
    ''' Area of one transverse bar leg. The constructors receive it directly, but load computes it
    ''' from the diameter read from the file.
    ''' </summary>
    Public transarea As Double
    Public longD As Double
    Public transD As Double
    ''' <summary>
    ''' Taken from the concrete material's E and passed to both concrete laws; GenerateSection also
    ''' uses it for Scale.
    ''' </summary>
    Public ConcreteModulus As Double


    Public Spacing As Double
    ''' <summary>
    ''' Built from the confined strength, strain and third parameter computed in the constructors;
    ''' the damage checks read its ec and ecu.
    ''' </summary>
    Public confinedConcrete As concPopovicLORNETIA = New concPopovicLORNETIA
    Public unconfinedConcrete As concPopovicLORNETIA = New concPopovicLORNETIA
    Public reinforcementSteel As steel01LORNETIA = New steel01LORNETIA

    ''' <summary>
    ''' Zero-based indices into AppState.ConcreteMaterials.concretes and
    ''' AppState.SteelMaterials.steels. The saved file stores them one-based, and load and save
    ''' convert between the two.
    ''' </summary>
    Public concMat As Integer
    Public steelMat As Integer

    ''' <summary>
    ''' Sizes that match the arrays built further down: 99 floats for 33 vertices (32 rim plus
    ''' centre), 96 fan indices, 192 side indices and 64 indices for each set of wire segments.
    ''' </summary>
    Public numVertex As Integer = 3 * (2 * 16 + 1)
    Public numIndices As Integer = 3 * 2 * 16
    Public numSideNdices As Integer = 6 * 2 * 16
    Public numWireIndices As Integer = 2 * 2 * 16
    Public numWireSideIndices As Integer = 2 * 2 * 16

    ''' <summary>
    ''' Builds a default 900 mm section with 50 mm cover, 16 bars and 82 mm spacing, using material
    ''' 0 of each AppState list. The derivation below is repeated in the other constructor,
    ''' reloadProperties and load.
    ''' </summary>
    Public Sub New(name)
        '   Define unique name for the element
        Me.Name = name


        Dim diam As Double = 900 '   mm
        Dim coverdistance As Double = 50 '   mm
        Dim numlongbars As Integer = 16
        Dim longitudinalarea As Double = 730 '   mm
        Dim transversearea As Double = 490 '   mm
        Dim stirrupsspacing As Double = 82 '   mm
        Me.concMat = 0
        Me.steelMat = 0
        ' AppState must already hold at least one concrete and one steel material, otherwise index
        ' 0 fails here.
        Dim fcconc As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean
        Dim epsc0 As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        Dim Fys As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density

        '   Build element
        Diameter = diam
        CoverDepth = coverdistance
        Me.numbars = numlongbars
        Me.longArea = longitudinalarea
        longD = 2 * Math.Sqrt(Me.longArea / Math.PI)
        Me.transarea = transversearea
        Spacing = stirrupsspacing
        Me.ConcreteModulus = AppState.ConcreteMaterials.concretes(concMat).E

        '   Unconfined concrete
        Me.unconfinedConcrete = New concPopovicLORNETIA(fcconc, epsc0, 3 * epsc0, Me.ConcreteModulus, rho)

        '   Confining equivalent superficial stress
        Dim dscc As Double = diam - 2 * coverdistance
        ' Longitudinal steel ratio of the core: 16·730 / (π·800²/4) ≈ 0.0232 for the defaults.
        Dim rhocc As Double = numlongbars * Me.longArea / (Math.PI * (diam - 2 * coverdistance) ^ 2 / 4)
        ' Volumetric transverse ratio; it reduces to 4·A/(s·dscc), i.e. 4·490/(82·800) ≈ 0.0299
        ' for the defaults.
        Dim rhotc As Double = (Me.transarea * Math.PI * dscc) / (Math.PI * stirrupsspacing * dscc ^ 2 / 4)
        ' Effective lateral pressure: a reduction factor of 1 − (s/2/dscc)/(1 − ρcc) times half of
        ' Fy·ρt. With the defaults the factor is 1 − 0.0513/0.9768 ≈ 0.9475, so for Fy = 400 the
        ' pressure is ≈ 0.9475·400·0.0299/2 ≈ 5.66.
        Dim frptc As Double = (1 - (stirrupsspacing / 2 / dscc) / (1 - rhocc)) * Fys * rhotc / 2

        '   Compute strengths
        Dim fccc As Double = fcconc * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * frptc / fcconc) - 2 * frptc / fcconc)
        ' Peak strain grows by five times the relative strength gain; a ratio of 1.931 gives
        ' epsc0·5.66.
        Dim epscc0 As Double = epsc0 * (1 + 5 * ((fccc / fcconc) - 1))
        ' Third parameter of the confined law, grown from 0.004 by the transverse steel term; it
        ' depends on fccc, so that value must be computed first.
        Dim Ecc As Double = 0.004 + 1.4 * (2 * rhotc * Fys / fccc)
        '   Assign result to the confined concrete model
        Me.confinedConcrete = New concPopovicLORNETIA(fccc, epscc0, Ecc, Me.ConcreteModulus, rho)

        '   Steel
        Me.reinforcementSteel = New steel01LORNETIA(Fys, 3260, 387)
    End Sub

    ''' <summary>
    ''' Parameters are untyped and late-bound; concmat and steelmat are zero-based material indices
    ''' and must be valid in AppState before the lookups below.
    ''' </summary>
    Public Sub New(D, hc, numbars, longArea, TransArea, S, concmat, steelmat)
        '   Build element
        Me.Diameter = D
        Me.CoverDepth = hc
        Me.numbars = numbars
        Me.longArea = longArea
        longD = 2 * Math.Sqrt(longArea / Math.PI)
        Me.transarea = TransArea
        Me.Spacing = S
        Me.concMat = concmat
        Me.steelMat = steelmat

        '   Concrete material parameters
        Dim fcconc As Double = AppState.ConcreteMaterials.concretes(concmat).FcMean
        Dim epsc0 As Double = AppState.ConcreteMaterials.concretes(concmat).PeakStrain
        '   Steel material parameter
        Dim Fys As Double = AppState.SteelMaterials.steels(steelmat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concmat).Density
        Me.ConcreteModulus = AppState.ConcreteMaterials.concretes(concmat).E

        '   Unconfined concrete
        Me.unconfinedConcrete = New concPopovicLORNETIA(fcconc, epsc0, 3 * epsc0, Me.ConcreteModulus, rho)

        '   Confining equivalent superficial stress
        Dim dscc As Double = D - 2 * hc
        Dim rhocc As Double = numbars * longArea / (Math.PI * (D - 2 * hc) ^ 2 / 4)
        Dim rhotc As Double = (TransArea * Math.PI * dscc) / (Math.PI * S * dscc ^ 2 / 4)
        Dim frptc As Double = (1 - (S / 2 / dscc) / (1 - rhocc)) * Fys * rhotc / 2

        '   Compute strengths
        Dim fccc As Double = fcconc * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * frptc / fcconc) - 2 * frptc / fcconc)
        Dim epscc0 As Double = epsc0 * (1 + 5 * ((fccc / fcconc) - 1))
        Dim Ecc As Double = 0.004 + 1.4 * (2 * rhotc * Fys / fccc)
        '   Assign result to the confined concrete model
        Me.confinedConcrete = New concPopovicLORNETIA(fccc, epscc0, Ecc, Me.ConcreteModulus, rho)

        '   Steel
        Me.reinforcementSteel = New steel01LORNETIA(Fys, 3260, 387)
    End Sub

    ''' <summary>
    ''' Recomputes all three material models from the current fields and AppState. Call it after
    ''' changing geometry, the material indices or the materials themselves, because the models are
    ''' not updated automatically.
    ''' </summary>
    Public Sub reloadProperties()
        '   Concrete material parameters
        Dim fcconc As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean
        Dim epsc0 As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        '   Steel material parameter
        Dim Fys As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density
        ConcreteModulus = AppState.ConcreteMaterials.concretes(concMat).E

        '   Unconfined concrete
        Me.unconfinedConcrete = New concPopovicLORNETIA(fcconc, epsc0, 3 * epsc0, Me.ConcreteModulus, rho)

        '   Confining equivalent superficial stress
        Dim dscc As Double = Diameter - 2 * CoverDepth
        Dim rhocc As Double = numbars * longArea / (Math.PI * (Diameter - 2 * CoverDepth) ^ 2 / 4)
        Dim rhotc As Double = (transarea * Math.PI * dscc) / (Math.PI * Spacing * dscc ^ 2 / 4)
        Dim frptc As Double = (1 - (Spacing / 2 / dscc) / (1 - rhocc)) * Fys * rhotc / 2

        '   Compute strengths
        Dim fccc As Double = fcconc * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * frptc / fcconc) - 2 * frptc / fcconc)
        Dim epscc0 As Double = epsc0 * (1 + 5 * ((fccc / fcconc) - 1))
        Dim Ecc As Double = 0.004 + 1.4 * (2 * rhotc * Fys / fccc)
        '   Assign result to the confined concrete model
        Me.confinedConcrete = New concPopovicLORNETIA(fccc, epscc0, Ecc, Me.ConcreteModulus, rho)

        '   Steel
        Me.reinforcementSteel = New steel01LORNETIA(Fys, 3260, 387)

    End Sub
    ''' <summary>
    ''' Makes a copy by calling the full constructor, so the material models are rebuilt from
    ''' AppState rather than shared. Only Name is copied on top of that; type and transD keep their
    ''' defaults.
    ''' </summary>
    Public Function CopyMe()
        Dim x As New ConcreteCircularLORNETIA(Diameter, CoverDepth, numbars, longArea, transarea, Spacing, concMat, steelMat)
        x.Name = Name
        Return x
    End Function
    ''' <summary>
    ''' Reads one tab-split saved record; words(0) is not used and words(1..9) follow the order that
    ''' save writes.
    ''' </summary>
    Public Sub load(words() As Object)
        Me.Name = words(1)
        Diameter = words(2)
        CoverDepth = words(3)
        numbars = words(4)
        longD = words(5)
        ' Bar diameters are stored in the file; the areas are rebuilt as π·d²/4, so a save and
        ' load round trip keeps the areas up to rounding.
        longArea = Math.PI * longD ^ 2 / 4
        transD = words(6)
        transarea = Math.PI * transD ^ 2 / 4
        Spacing = words(7)
        ' One-based in the file, zero-based in memory; a stored 0 becomes −1 and fails the
        ' AppState lookups below.
        concMat = words(8) - 1
        steelMat = words(9) - 1

        '   Concrete material parameters
        Dim fcconc As Double = AppState.ConcreteMaterials.concretes(Me.concMat).FcMean
        Dim epsc0 As Double = AppState.ConcreteMaterials.concretes(Me.concMat).PeakStrain
        '   Steel material parameter
        Dim Fys As Double = AppState.SteelMaterials.steels(Me.steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(Me.concMat).Density
        ConcreteModulus = AppState.ConcreteMaterials.concretes(Me.concMat).E

        '   Unconfined concrete
        Me.unconfinedConcrete = New concPopovicLORNETIA(fcconc, epsc0, 3 * epsc0, Me.ConcreteModulus, rho)

        '   Confining equivalent superficial stress
        Dim dscc As Double = Me.Diameter - 2 * Me.CoverDepth
        Dim rhocc As Double = Me.numbars * Me.longArea / (Math.PI * (Me.Diameter - 2 * Me.CoverDepth) ^ 2 / 4)
        Dim rhotc As Double = (Me.transarea * Math.PI * dscc) / (Math.PI * Me.Spacing * dscc ^ 2 / 4)
        Dim frptc As Double = (1 - (Me.Spacing / 2 / dscc) / (1 - rhocc)) * Fys * rhotc / 2

        '   Compute strengths
        Dim fccc As Double = fcconc * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * frptc / fcconc) - 2 * frptc / fcconc)
        Dim epscc0 As Double = epsc0 * (1 + 5 * ((fccc / fcconc) - 1))
        Dim Ecc As Double = 0.004 + 1.4 * (2 * rhotc * Fys / fccc)
        '   Assign result to the confined concrete model
        Me.confinedConcrete = New concPopovicLORNETIA(fccc, epscc0, Ecc, Me.ConcreteModulus, rho)

        '   Steel
        Me.reinforcementSteel = New steel01LORNETIA(Fys, 3260, 387)

    End Sub
    ''' <summary>
    ''' Writes the section as one tab-separated record to file number 1, with the bar diameters and
    ''' one-based material numbers that load expects.
    ''' </summary>
    Public Sub save()
        Dim variables As String = ""
        '   save to output file
        Dim myVariables(16) As String
        myVariables(0) = Name
        myVariables(1) = vbTab
        myVariables(2) = Diameter
        myVariables(3) = vbTab
        myVariables(4) = CoverDepth
        myVariables(5) = vbTab
        myVariables(6) = numbars
        myVariables(7) = vbTab
        myVariables(8) = longD
        myVariables(9) = vbTab
        ' Transverse diameter derived back from the area, √(4A/π), which inverts load's π·d²/4.
        myVariables(10) = Math.Sqrt(4 * transarea / Math.PI)
        myVariables(11) = vbTab
        myVariables(12) = Spacing
        myVariables(13) = vbTab
        myVariables(14) = concMat + 1
        myVariables(15) = vbTab
        myVariables(16) = steelMat + 1
        variables = String.Concat(myVariables)

        ' The record starts with a tab and the tag ConcreteCircularELE, so when it is split, the
        ' name ends up at the index that load reads as words(1).
        PrintLine(1, vbTab & "ConcreteCircularELE" & vbTab & variables)
    End Sub
    ''' <summary>
    ''' Writes three materials and one fiber section to file number 1. Because the counters are
    ''' passed ByRef, the caller's next section id goes up by 1 and the next material id goes up by
    ''' 3, which keeps ids unique across successive calls.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        clearSection()

        ' Material ids are consecutive: confined concrete = materialId, unconfined = +1, steel =
        ' +2; the fiber and patch calls below rely on this mapping.
        confinedConcrete.printmaterial(materialId)
        unconfinedConcrete.printmaterial(materialId + 1)
        reinforcementSteel.printmaterial(materialId + 2)

        If Me.numbars = 1 Then
            Me.InputFiber(0, 0, Me.longArea, materialId + 2)
        ElseIf Me.numbars = 0 Then

        Else
            ' Bars go on a circle of radius (D − cover)/2, e.g. 425 for the defaults, so it is
            ' this radius and not dscc/2 that defines the bar positions used everywhere else in
            ' this class.
            Me.InputCirLayer(materialId + 2, Me.numbars, Me.longArea, 0, 0, (Me.Diameter - Me.CoverDepth) / 2, "0", "0")
        End If
        ' Confined patch from the centre out to the bar radius, then an unconfined ring from the
        ' bar radius to D/2.
        Me.InputCirPatch(materialId, 45, 45, 0, 0, 0, (Me.Diameter - Me.CoverDepth) / 2)
        Me.InputCirPatch(materialId + 1, 45, 4, 0, 0, (Me.Diameter - Me.CoverDepth) / 2, Me.Diameter / 2)

        ' Adds to the inherited Scale rather than replacing it, so its value depends on what Scale
        ' held before this call.
        Scale = Scale + Me.ConcreteModulus / 52 * (Math.PI * Me.Diameter ^ 4 / 244)

        Me.PrintSection(sectionId, Scale)
        sectionId = sectionId + 1
        materialId = materialId + 3
    End Sub
    ''' <summary>
    ''' Gross area π·D²/4 times the confined concrete's rho, i.e. mass per unit length in whatever
    ''' units the inputs use.
    ''' </summary>
    Public Function getMass()
        Return Math.PI * Diameter ^ 2 / 4 * confinedConcrete.rho
    End Function

    ''' <summary>
    ''' Opens the displacement recorder file; the path pattern Results-…-Pier-…-I-….dat is the one
    ''' chartTHperformance reads back. intPoint is not used.
    ''' </summary>
    Public Sub exportPerformanceFileOpen(analysisID, intPoint, pierid, eleId)
        Dim link = "\Results-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & ".dat"
        PrintLine(1, "Recorder " & vbTab & vbTab & "Results-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & vbTab & "-file " & vbTab & link & vbTab & "disp;")
    End Sub
    ''' <summary>
    ''' Writes three fiber stress–strain recorders at the same three positions that getPlane uses to
    ''' rebuild the strain plane, so the order of values in the output must stay 1, 7, 14.
    ''' </summary>
    Public Sub exportPerformanceRecorders(analysisID, intPoint, pierid, eleId)
        Dim material As Integer
        ' Positions are 2π(k−1)/8 + π/16 on the bar circle; for D = 900 and cover = 50, position 1
        ' is at about (416.8, 82.9).
        Dim tetha0 As Double = Math.PI / 16
        Dim point As String
        Dim recorders As String
        material = 1
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the corner fiber
        recorders = "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -time " & vbTab & "-section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;"

        ' Here material is a position number, not a material id; 7 lies at 3π/2 + π/16.
        material = 7
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the mid fiber
        recorders = recorders & vbCrLf & "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -time " & vbTab & "-section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;"

        ' Position 14 gives 13π/4 + π/16, which is the same point as 5π/4 + π/16.
        material = 14
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the reinforcement fiber
        recorders = recorders & vbCrLf & "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -time " & vbTab & "-section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;" & Chr(13)

        PrintLine(1, "Recorder " & vbTab & vbTab & "-file " & vbTab & "Results-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & " " & recorders)
    End Sub
    ''' <summary>
    ''' Closes the recorder that exportPerformanceFileOpen opened, using the same name; the expected
    ''' order is open, recorders, close.
    ''' </summary>
    Public Sub exportPerformanceFileClose(analysisID, intPoint, pierid, eleId)
        PrintLine(1, "Recorder " & vbTab & vbTab & "close Results-" & analysisID & "-Pier-" & pierid & "-I-" & eleId)
    End Sub
    ''' <summary>
    ''' Like exportPerformanceRecorders but at positions 1, 2 and 3 (π/16, π/4 + π/16, π/2 + π/16),
    ''' which differ from the positions getPlane assumes. The recorder strings are joined without a
    ''' separator.
    ''' </summary>
    Public Sub exportPerformanceRecorders2(analysisID, intPoint, pierid, eleId)
        Dim material As Integer
        Dim tetha0 As Double = Math.PI / 16
        Dim point As String
        Dim recorders As String
        material = 1
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the corner fiber
        recorders = "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;"

        material = 2
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the mid fiber
        recorders = recorders & "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;"

        material = 3
        point = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (material - 1) / 8 + tetha0) & " " & (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (material - 1) / 8 + tetha0)
        '   Generate the recorder for the reinforcement fiber
        recorders = recorders & "recorder" & vbTab & vbTab & "Element " & vbTab & eleId & " -section" & vbTab & intPoint & vbTab & "fiber " & point & " material " & vbTab & "stressStrain;"

        PrintLine(1, "Recorder " & vbTab & vbTab & "-file " & vbTab & "\Results-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & " " & recorders)
    End Sub
    ''' <summary>
    ''' Copies the three strains of one time step from the ReactionsAnalysis file into
    ''' strainDistribution(0..2), as strings.
    ''' </summary>
    Public Sub ImportPerformanceRecorders(url, analysisID, pierid, eleId, timestep, ByRef strainDistribution)
        Dim link As String = url + "\ReactionsAnalysis-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & ".dat"
        Dim reader As IO.StreamReader = New IO.StreamReader(link)
        Dim line As String
        Dim lines As String()
        Dim count As Integer = 0
        ' The first line is read and discarded before the loop, so with timestep = 1 the second
        ' line of the file is used; if timestep is 0 or past the end, strainDistribution is left
        ' unchanged.
        line = reader.ReadLine()
        lines = line.Split({vbTab, " "}, StringSplitOptions.None)

        Do While Not reader.EndOfStream
            line = reader.ReadLine()
            lines = line.Split({vbTab, " "}, StringSplitOptions.None)
            count += 1
            If count = timestep Then
                strainDistribution(0) = lines(0)
                strainDistribution(1) = lines(1)
                strainDistribution(2) = lines(2)
                Exit Do
            End If
        Loop

        reader.Close()
    End Sub
    ''' <summary>
    ''' The three exportFragility methods just forward to the performance recorder open, write and
    ''' close methods, so both outputs share one recorder file naming scheme.
    ''' </summary>
    Public Sub exportFragilityFilesOpen(analysisID, intPoint, pierid, eleId)
        exportPerformanceFileOpen(analysisID, intPoint, pierid, eleId)
    End Sub
    Public Sub exportFragility(analysisID, intPoint, pierid, eleId)
        exportPerformanceRecorders(analysisID, intPoint, pierid, eleId)
    End Sub
    Public Sub exportFragilityFiles(analysisID, intPoint, pierid, eleId)
        exportPerformanceFileClose(analysisID, intPoint, pierid, eleId)
    End Sub

    ''' <summary>
    ''' Scans every step after the first line and returns {lowest section strain, highest bar
    ''' strain} over the whole record.
    ''' </summary>
    Public Function ImportFragility(url, analysisID, pierid, eleId)

        ' Starting values: the result is never above 0.86 for the minimum or below 0.0055 for the
        ' maximum, whatever the file holds.
        Dim epsmax = 0.0055
        Dim epsmin = 0.86
        Dim link As String = url + "\ReactionsAnalysis-" & analysisID & "-Pier-" & pierid & "-I-" & eleId & ".dat"
        Dim reader As IO.StreamReader = New IO.StreamReader(link)
        Dim line As String
        Dim lines As String()
        line = reader.ReadLine()
        lines = line.Split({vbTab, " "}, StringSplitOptions.None)

        Do While Not reader.EndOfStream
            line = reader.ReadLine()
            lines = line.Split({vbTab, " "}, StringSplitOptions.None)

            Dim words As String() = {lines(0), lines(1), lines(2)}
            Dim triplets = getPlane(words)
            ' A NaN minimum is not caught by Math.Min ordering alone, so the check below shows a
            ' message box for every such step but still continues the scan.
            epsmin = Math.Min(epsmin, getMinStrain(triplets))
            If Double.IsNaN(getMinStrain(triplets)) Then
                MsgBox("This value must not be NaN", MsgBoxStyle.OkOnly)
            End If
            ' Bars are placed here without the π/16 offset, matching the bar layout of the
            ' drawings rather than that of the recorder positions.
            For i As Integer = 1 To numbars

                epsmax = Math.Max(epsmax, getStrain(triplets, (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (i - 1) / numbars), (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (i - 1) / numbars)))

            Next
        Loop

        reader.Close()
        Return {epsmin, epsmax}
    End Function
    ''' <summary>
    ''' Returns a damage level from a triplet of recorded strains (compression negative). The checks
    ''' run from most to least severe, so 3 means confined strain ≤ −ecu, 2 means ≤ −ec, 1 means a
    ''' bar at or above Fy/Es, and 0 otherwise.
    ''' </summary>
    Public Function getDamage(tripletStrain)
        Dim damage
        Dim triplets = Me.getPlane(tripletStrain)
        Dim epsmin As Double = getMinStrain(triplets)
        ' Starting value for the bar maximum; with numbars = 0 it stays −2000, so level 1 cannot
        ' be reached.
        Dim epsmax As Double = -2000
        For i As Integer = 1 To numbars
            epsmax = Math.Max(epsmax, getStrain(triplets, (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (i - 1) / numbars), (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (i - 1) / numbars)))
        Next

        ' Severity wins: with ec = 0.002 and ecu = 0.015, a minimum of −0.005 returns 2 even if
        ' bars have yielded.
        If epsmin <= -confinedConcrete.ecu Then
            damage = 3
        ElseIf epsmin <= -confinedConcrete.ec Then
            damage = 2
        ElseIf epsmax >= reinforcementSteel.Fy / reinforcementSteel.Es Then
            damage = 1
        Else
            damage = 0
        End If

        Return damage
    End Function

    ''' <summary>
    ''' Solves a·x + b·y + c·ε + d = 0 for ε at point (x, y); it relies on c ≠ 0, which getPlane
    ''' provides while Diameter ≠ CoverDepth.
    ''' </summary>
    Public Function getStrain(plane, x, y)
        Return -(plane(0) * x + plane(1) * y + plane(3)) / plane(2)
    End Function
    ''' <summary>
    ''' Fits the plane ε(x, y) through the three recorded fiber strains, taken in the order written
    ''' by exportPerformanceRecorders, and returns {a, b, c, d}.
    ''' </summary>
    Public Function getPlane(tripletstrain)
        Dim epsmin
        Dim Xmin As Double
        Dim Ymin As Double
        Dim epsminp
        Dim Xminp As Double
        Dim Yminp As Double

        Dim a
        Dim b
        Dim c As Double
        Dim d


        Dim N As Integer

        Dim tetha0 As Double = Math.PI / 16

        ' Positions 1, 7 and 14 on the bar circle, the same as the recorders; changing either side
        ' alone would break the fit.
        N = 1
        Xmin = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (N - 1) / 8 + tetha0)
        Ymin = (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (N - 1) / 8 + tetha0)
        epsmin = tripletstrain(0)

        N = 7
        Xminp = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (N - 1) / 8 + tetha0)
        Yminp = (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (N - 1) / 8 + tetha0)
        epsminp = tripletstrain(1)

        N = 14
        Dim Xmid = (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (N - 1) / 8 + tetha0)
        Dim Ymid = (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (N - 1) / 8 + tetha0)
        Dim epsmid = tripletstrain(2)


        ' (a, b, c) is the cross product of P7 − P1 and P14 − P1 in (x, y, ε). c is twice the
        ' signed triangle area in plan view, non-zero for three distinct points on a circle.
        a = (Yminp - Ymin) * (epsmid - epsmin) - (Ymid - Ymin) * (epsminp - epsmin)
        b = (epsminp - epsmin) * (Xmid - Xmin) - (epsmid - epsmin) * (Xminp - Xmin)
        c = (Xminp - Xmin) * (Ymid - Ymin) - (Xmid - Xmin) * (Yminp - Ymin)
        ' Offset chosen so that the plane passes through the first point.
        d = -(a * Xmin + b * Ymin + c * epsmin)

        Return {a, b, c, d}
    End Function
    ''' <summary>
    ''' Finds the lowest strain on the bar circle: the plane's gradient is (xp, yp), so the minimum
    ''' lies in the direction −gradient at radius (D − cover)/2.
    ''' </summary>
    Public Function getMinStrain(Plane)
        Dim epsilon0

        Dim yp As Double = -Plane(1) / Plane(2)
        Dim xp As Double = -Plane(0) / Plane(2)

        Dim norm As Double = Math.Sqrt(xp ^ 2 + yp ^ 2)
        ' A plane with a = b = 0 is uniform, so its strain is −d/c everywhere; this branch keeps
        ' the zero norm out of the division.
        If Plane(0) = 0 And Plane(1) = 0 Then
            epsilon0 = -Plane(3) / Plane(2)
        Else
            Dim point() As Double = {-xp / norm * (Diameter - CoverDepth) / 2, -yp / norm * (Diameter - CoverDepth) / 2}

            epsilon0 = -(Plane(0) * point(0) + Plane(1) * point(1) + Plane(3)) / Plane(2)
        End If

        Return epsilon0
    End Function
    ''' <summary>
    ''' Same point as in getMinStrain but with no uniform-plane branch; with a = b = 0 the norm is 0
    ''' and both coordinates come out NaN.
    ''' </summary>
    Public Function getMinStrainPoint(Plane)
        Dim yp As Double = -Plane(1) / Plane(2)
        Dim xp As Double = -Plane(0) / Plane(2)

        Dim norm As Double = Math.Sqrt(xp ^ 2 + yp ^ 2)

        Dim point() As Double = {-xp / norm * (Diameter - CoverDepth) / 2, -yp / norm * (Diameter - CoverDepth) / 2}

        Return New point2d(point(0), point(1))
    End Function


    ''' <summary>
    ''' Plots the minimum section strain (series 0) and maximum bar strain (series 1) for each step
    ''' of the Results file, then horizontal limit lines at Fy/Es, −ec and −ecu across the full time
    ''' span.
    ''' </summary>
    Public Sub chartTHperformance(Chart2, PerformanceLocation, url, analysisid, pierid, eleid, dt)
        Chart2.Series.Clear()
        ChartHelpers.ChartDefine(Chart2, "Mean", False, Color.Red, True)
        ChartHelpers.ChartDefine(Chart2, "Minimum", False, Color.Blue, True)
        Dim t As Double = 0
        '   Minimum strain 
        Dim link As String = url + "\Results-" & analysisid & "-Pier-" & pierid & "-I-" & eleid & ".dat"
        Dim reader As IO.StreamReader = New IO.StreamReader(link)
        Dim line As String
        Dim lines As String()
        ' The first line is skipped, and t is incremented before plotting, so the first point is
        ' at t = dt.
        line = reader.ReadLine()
        lines = line.Split({vbTab, " "}, StringSplitOptions.None)

        Do While Not reader.EndOfStream
            line = reader.ReadLine()
            lines = line.Split({vbTab, " "}, StringSplitOptions.None)
            Dim words As String() = {lines(0), lines(1), lines(2)}
            Dim triplets = Me.getPlane(words)
            Dim epsmin As Double = getMinStrain(triplets)

            '       evaluate maximum strain at the rebar
            Dim epsmax As Double = -2000
            For i As Integer = 1 To numbars
                epsmax = Math.Max(epsmax, getStrain(triplets, (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (i - 1) / numbars), (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (i - 1) / numbars)))
            Next


            t += dt
            ChartHelpers.ChartaddLine(Chart2, 0, t, epsmin)
            ChartHelpers.ChartaddLine(Chart2, 1, t, epsmax)
        Loop
        reader.Close()
        ' The limit lines run from 0 to the last t, so they must be added after the loop has set
        ' that t.
        ChartHelpers.ChartDefine(Chart2, "Reinforcement Fy/E", True, Color.Blue, True)
        ChartHelpers.ChartaddLine(Chart2, 2, 0, reinforcementSteel.Fy / reinforcementSteel.Es)
        ChartHelpers.ChartaddLine(Chart2, 2, t, reinforcementSteel.Fy / reinforcementSteel.Es)

        ChartHelpers.ChartDefine(Chart2, "Cover εc", True, Color.Red, True)
        ChartHelpers.ChartaddLine(Chart2, 3, 0, -confinedConcrete.ec)
        ChartHelpers.ChartaddLine(Chart2, 3, t, -confinedConcrete.ec)

        ChartHelpers.ChartDefine(Chart2, "Core εcu", True, Color.DarkRed, True)
        ChartHelpers.ChartaddLine(Chart2, 4, 0, -confinedConcrete.ecu)
        ChartHelpers.ChartaddLine(Chart2, 4, t, -confinedConcrete.ecu)

    End Sub

    ''' <summary>
    ''' Fills three series from the PierAnalysis file: vlist(0) time, vlist(1) minimum strain and
    ''' vlist(2) maximum bar strain, and appends three names to namelist. Chart2 and
    ''' PerformanceLocation are not used.
    ''' </summary>
    Public Sub getChartSeries(Chart2, PerformanceLocation, url, analysisid, pierid, eleid, dt, ByRef vlist, ByRef namelist)
        namelist.Add("concrete minimum")
        namelist.Add("concrete mean")
        namelist.Add("reinforcement maximum")

        vlist.Add(New List(Of Double))
        vlist.Add(New List(Of Double))
        vlist.Add(New List(Of Double))

        Dim t As Double = 0
        Dim link As String = url + "\PierAnalysis-" & analysisid & "-Pier-" & pierid & "-I-" & eleid & ".dat"
        Dim reader As IO.StreamReader = New IO.StreamReader(link)
        Dim line As String
        Dim lines As String()
        line = reader.ReadLine()
        lines = line.Split({vbTab, " "}, StringSplitOptions.None)

        Do While Not reader.EndOfStream
            line = reader.ReadLine()
            lines = line.Split({vbTab, " "}, StringSplitOptions.None)
            Dim words As String() = {lines(0), lines(1), lines(2)}
            Dim triplets = Me.getPlane(words)
            Dim epsmin As Double = getMinStrain(triplets)
            Dim epmax As Double = -2000
            For i As Integer = 1 To numbars
                epmax = Math.Max(epmax, getStrain(triplets, (Diameter - CoverDepth) / 2 * Math.Cos(2 * Math.PI * (i - 1) / numbars), (Diameter - CoverDepth) / 2 * Math.Sin(2 * Math.PI * (i - 1) / numbars)))
            Next

            t += dt
            ' The three lists grow together, one entry per step after the first line.
            vlist(0).Add(t)
            vlist(1).Add(epsmin)
            vlist(2).Add(epmax)

        Loop
        reader.Close()

    End Sub

    ''' <summary>
    ''' Draws the section with no strain state: the outer circle, a ring and every bar in black.
    ''' </summary>
    Public Sub Draw2DSectionNoStrains(ByRef illustration As PictureBox, ByRef graphics As Graphics)
        Me.tempgraphics.define(illustration, illustration.BackColor, False, 0)
        Me.tempgraphics.clearBackGround()

        Dim thickPen As Pen = New Pen(Brushes.Black, 0)
        Dim thickPengray As Pen = New Pen(Brushes.DimGray, 0)
        ' Pixels per unit length, so the whole diameter fits the smaller side of the picture.
        Dim radius As Single = 1 * Math.Min(tempgraphics.width, tempgraphics.height) / Diameter
        Me.tempgraphics.drawFillCircle(thickPen, Brushes.LightGray, Diameter, radius, 0, 0, False)
        ' The ring has diameter D − cover + longD, which passes just outside the bars whose
        ' centres lie at diameter D − cover.
        Me.tempgraphics.drawCircle(thickPengray, Diameter - CoverDepth + longD, radius, 0, 0)

        Dim i As Integer
        Dim tetha0 As Single
        Dim x, y As Single
        For i = 1 To numbars
            tetha0 = 2 * Math.PI * (i - 1) / numbars
            y = (Diameter - CoverDepth) / 2 * Math.Sin(tetha0)
            x = (Diameter - CoverDepth) / 2 * Math.Cos(tetha0)
            Me.tempgraphics.drawFillCircle(thickPen, Brushes.Black, longD, radius, y, x, False)
        Next
        Me.tempgraphics.RenderInPicture(graphics)

    End Sub
    ''' <summary>
    ''' Draws the section for one strain triplet and returns a capsule whose text reflects the worst
    ''' state found: core crushing (2) takes precedence over bar yielding (1). Level 3 is not
    ''' produced here.
    ''' </summary>
    Public Function Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef strain() As Double)
        Dim damage As New DamageTextCapsule
        Dim damageN As Integer = 0
        damage.maintext = "No damage"

        Me.tempgraphics.define(illustration, illustration.BackColor, False, 0)
        Me.tempgraphics.clearBackGround()

        '   get principal planes
        Dim plane = Me.getPlane(strain)

        Dim thickPen As Pen = New Pen(Brushes.Black, 0)
        Dim thickPengray As Pen = New Pen(Brushes.DimGray, 0)
        Dim radius As Single = 1 * Math.Min(tempgraphics.width, tempgraphics.height) / Diameter
        Me.tempgraphics.drawFillCircle(thickPen, Brushes.LightGray, Diameter, radius, 0, 0, False)

        '   draw core if min strain is grather than confined concrete strain
        Dim epsmin As Double = getMinStrain(plane)
        ' Shades the zone beyond −ec only when the minimum on the bar circle is below it.
        If epsmin < -confinedConcrete.ec Then
            damageN = Math.Max(damageN, 2)

            ' Strain varies linearly along the diameter through the minimum point; the strain at
            ' the opposite point fixes the slope.
            Dim point As point2d = getMinStrainPoint(plane)
            Dim strainvthat As Double = getStrain(plane, -point.x, -point.y)
            Dim angle As Double = Math.Atan2(point.y, point.x)
            ' Distance from the centre of the chord that bounds the shaded zone. With D = 900, ec
            ' = 0.002, a minimum of −0.004 and an opposite strain of 0.006, it is 450 −
            ' 900·0.002/0.010 = 270.
            Dim radiusultim As Double = (-confinedConcrete.ec - epsmin) / (epsmin - strainvthat) * 2 * Diameter / 2 + Diameter / 2

            ' Angle subtended by that chord: 2·asin(√(450² − 270²)/450) = 2·asin(0.8) ≈ 1.85 rad.
            ' If |radiusultim| > D/2, the root is of a negative number and alpha is NaN.
            Dim alpha As Double = 2 * Math.Asin(Math.Sqrt((Diameter / 2) ^ 2 - radiusultim ^ 2) / (Diameter / 2))
            Me.tempgraphics.drawFillArc(thickPen, Brushes.IndianRed, Diameter, angle - alpha / 2, angle + alpha / 2, radius, 0, 0)
        End If


        Me.tempgraphics.drawCircle(thickPengray, Diameter - CoverDepth + longD, radius, 0, 0)

        Dim i As Integer
        Dim tetha0 As Single
        Dim x, y As Single
        For i = 1 To numbars
            tetha0 = 2 * Math.PI * (i - 1) / numbars
            y = (Diameter - CoverDepth) / 2 * Math.Sin(tetha0)
            x = (Diameter - CoverDepth) / 2 * Math.Cos(tetha0)

            ' Bars at or above yield strain Fy/Es are filled in a different colour and raise the
            ' level to at least 1.
            If getStrain(plane, y, x) >= reinforcementSteel.Fy / reinforcementSteel.Es Then
                tempgraphics.drawFillCircle(thickPen, Brushes.LightSeaGreen, longD, radius, y, x, False)
                damageN = Math.Max(damageN, 1)
            Else
                Me.tempgraphics.drawFillCircle(thickPen, Brushes.Black, longD, radius, y, x, False)
            End If
        Next
        Me.tempgraphics.RenderInPicture(graphics)
        If damageN = 0 Then
            damage.maintext = "No damage"
        ElseIf damageN = 1 Then
            damage.maintext = "Reinforcement Yielded"
        ElseIf damageN = 2 Then
            damage.maintext = "Core Concrete Yielded"
        End If
        Return damage
    End Function

    ''' <summary>
    ''' Packs one ring of 3D mesh data; vertexId is the index of this ring's first vertex in a
    ''' shared vertex buffer, and every index array is offset by it.
    ''' </summary>
    Public Function DrawSection(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, Optional color = 0)
        Dim sectionscurrent As New SectionGraphicsStorageLORNETIA
        sectionscurrent.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        sectionscurrent.Sectionindices = SectionIndices(vertexId)
        sectionscurrent.Sectioncolors = SectionColors(color)
        sectionscurrent.Wireindices = WireIndices(vertexId)
        sectionscurrent.Wirecolors = WireColors()

        ' The side faces join this ring to the 33 vertices just before it, so connectWithPrevious
        ' requires the previous section to occupy vertexId − 33 to vertexId − 1.
        If connectWithPrevious Then
            sectionscurrent.SideIndices = SideIndices(vertexId)
            sectionscurrent.WireSideIndices = WireSideIndices(vertexId)
        End If
        sectionscurrent.renderingstyle = 1
        Return sectionscurrent
    End Function
    ''' <summary>
    ''' Returns 99 floats: 32 rim points on the full diameter, followed by the centre in floats
    ''' 96–98.
    ''' </summary>
    Public Function SectionVertices(xc, yc, zc, thetax, thetay, thetaz)

        Dim vertexCoords(98) As Single
        ' The angle is i/32·2π for i = 1 to 32, so rim vertex 31 (i = 32) lies at angle 0.
        For i As Integer = 1 To 2 * 16
            vertexCoords(3 * (i - 1) + 0) = xc + Diameter / 2 * Math.Cos(i / (2 * 16) * 2 * Math.PI)
            vertexCoords(3 * (i - 1) + 1) = yc + Diameter / 2 * Math.Sin(i / (2 * 16) * 2 * Math.PI)
            vertexCoords(3 * (i - 1) + 2) = zc
        Next
        vertexCoords(96) = xc
        vertexCoords(97) = yc
        vertexCoords(98) = zc

        ' 99 / 3 = 33 vertices; each is passed to the rotation together with the section centre
        ' and the three angles.
        Dim vertexN As Double = vertexCoords.Count / 3
        For j As Double = 1 To vertexN Step 1
            PointTransform.rotatePointLORNETIA(vertexCoords(3 * (j - 1)), vertexCoords(3 * (j - 1) + 1), vertexCoords(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return vertexCoords
    End Function
    ''' <summary>
    ''' Triangle fan of 32 triangles, each made of the centre (vertexId + 32) and two neighbouring
    ''' rim vertices.
    ''' </summary>
    Public Function SectionIndices(vertexId)
        Dim vertexIndices(95) As Short
        For i As Integer = 1 To 2 * 16 - 1
            vertexIndices(3 * (i - 1) + 0) = vertexId + 32
            vertexIndices(3 * (i - 1) + 1) = vertexId + i - 1
            vertexIndices(3 * (i - 1) + 2) = vertexId + i
        Next
        ' Closing triangle that joins rim vertex 31 back to 0. Indices are Short, so vertexId + 32
        ' above 32767 overflows on conversion.
        vertexIndices(93) = vertexId + 32
        vertexIndices(94) = vertexId + 31
        vertexIndices(95) = vertexId + 0
        Return vertexIndices
    End Function
    ''' <summary>
    ''' Per-vertex RGB for the 33 vertices. The grey level 1 − cos(i·2π/450)·143/255 rises slowly
    ''' from about 0.44 (i = 1) to 0.50 (i = 33).
    ''' </summary>
    Public Function SectionColors(color)
        Dim vertexColors(98) As Single
        If color = 0 Then
            For i As Integer = 1 To 2 * 16 + 1
                vertexColors(3 * i - 3) = 1 - Math.Cos(i * 2 * Math.PI / 450) * (143 / 255)
                vertexColors(3 * i - 2) = 1 - Math.Cos(i * 2 * Math.PI / 450) * (143 / 255)
                vertexColors(3 * i - 1) = 1 - Math.Cos(i * 2 * Math.PI / 450) * (143 / 255)
            Next
        Else
            ' Any non-zero color keeps only the red channel.
            For i As Integer = 1 To 2 * 16 + 1
                vertexColors(3 * i - 3) = 1 - Math.Cos(i * 2 * Math.PI / 450) * (143 / 255)
                vertexColors(3 * i - 2) = 0
                vertexColors(3 * i - 1) = 0
            Next

        End If
        Return vertexColors
    End Function
    ''' <summary>
    ''' Two triangles per rim edge between this ring and the previous one (offset −33), giving 32
    ''' quads in 192 indices; vertexId below 33 yields negative indices.
    ''' </summary>
    Public Function SideIndices(vertexId)
        Dim sideVertexIndices(191) As Short
        Dim N As Integer = 2 * 16 + 1
        For i As Integer = 1 To 2 * 16 - 1
            sideVertexIndices(6 * (i - 1) + 0) = vertexId + (i - 1)
            sideVertexIndices(6 * (i - 1) + 1) = vertexId + i
            sideVertexIndices(6 * (i - 1) + 2) = vertexId + i - 1 - N
            sideVertexIndices(6 * (i - 1) + 3) = vertexId + i - 1 - N
            sideVertexIndices(6 * (i - 1) + 4) = vertexId + i - N
            sideVertexIndices(6 * (i - 1) + 5) = vertexId + i
        Next
        ' Closing quad between rim vertices 0 and 31 of both rings.
        sideVertexIndices(186) = vertexId + 0
        sideVertexIndices(187) = vertexId + 31
        sideVertexIndices(188) = vertexId + 0 - N
        sideVertexIndices(189) = vertexId + 0 - N
        sideVertexIndices(190) = vertexId + 31 - N
        sideVertexIndices(191) = vertexId + 31
        Return sideVertexIndices
    End Function

    ''' <summary>
    ''' 32 line segments around the rim, the last closing vertex 31 back to 0; the centre vertex is
    ''' not used.
    ''' </summary>
    Public Function WireIndices(vertexId)
        Dim wireVertexIndices(63) As Short
        For i = 1 To 2 * 16 - 1
            wireVertexIndices(2 * (i - 1) + 0) = vertexId + (i - 1)
            wireVertexIndices(2 * (i - 1) + 1) = vertexId + i
        Next
        wireVertexIndices(62) = vertexId + 0
        wireVertexIndices(63) = vertexId + 31
        Return wireVertexIndices
    End Function
    ''' <summary>
    ''' Black for all 33 vertices.
    ''' </summary>
    Public Function WireColors()
        Dim wireVertexColors(98) As Single
        For i As Integer = 1 To 2 * 16 + 1
            wireVertexColors(3 * i - 3) = 0
            wireVertexColors(3 * i - 2) = 0
            wireVertexColors(3 * i - 1) = 0
        Next
        Return wireVertexColors
    End Function
    ''' <summary>
    ''' Produces the same rim segments as WireIndices, offset by vertexId.
    ''' </summary>
    Public Function WireSideIndices(vertexId)
        Dim wireSideVertexIndices(63) As Short
        For i = 1 To 2 * 16 - 1
            wireSideVertexIndices(2 * (i - 1) + 0) = vertexId + (i - 1)
            wireSideVertexIndices(2 * (i - 1) + 1) = vertexId + i
        Next
        wireSideVertexIndices(62) = vertexId + 0
        wireSideVertexIndices(63) = vertexId + 31
        Return wireSideVertexIndices
    End Function
    ''' <summary>
    ''' Limit strain by id: 0 gives steel yield Fy/Es, 1 gives ec, 2 gives ecu; any other id returns
    ''' Nothing.
    ''' </summary>
    Public Function limistate(limitId)
        If limitId = 0 Then
            Return reinforcementSteel.Fy / reinforcementSteel.Es
        ElseIf limitId = 1 Then
            Return confinedConcrete.ec
        ElseIf limitId = 2 Then
            Return confinedConcrete.ecu
        End If
    End Function
End Class
