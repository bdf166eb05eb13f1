Partial Public Class FRM_HelicalWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one reinforced concrete section that spans the full pile length, Lfree + Lfix, and
    ''' can switch on a belled base. P.Li and Pileparts are cleared here, so anything the wizard
    ''' built earlier is replaced rather than extended.
    ''' </summary>
    Friend Sub WizardpileDrilledRCbelled(ByRef P As MOD_Helical.Helical_Pile, ByRef Pileparts As List(Of Object))

        P.GeneralType = 0

        Dim R As CircularConcreteSection

        R = New CircularConcreteSection("RC PILE #" & Pileparts.Count)

        'główna część trzpienia
        Dim MaxConcIndex As Integer = CmbConcreteGrade.SelectedIndex
        Dim MaxBarIndex As Integer = CmbRebarGrade.SelectedIndex

        ' Runs before WizardInput because it may append a typed-in grade to the project material
        ' arrays and change either index from -1 to the new entry's index.
        SetConcRebarMaterialIndexes(MaxConcIndex, MaxBarIndex)

        ' Diameter and cover are passed as raw text. The rebar area and name come from the same
        ' CountryLookup.Rebars entry chosen by CmbRebarSize, so that combo needs a selection; an
        ' index of -1 is out of range.
        R.WizardInput(ResultTextBox.Text, SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)

        R.ParametrizationConcreteSection()
        R.Name = GeometryHelpers.ConfigTextTwo & ResultTextBox.Text

        ' Clearing happens after the section is built, so Pileparts ends up holding exactly one
        ' part, at index 0.
        P.Li.Clear() : Pileparts.Clear() : Pileparts.Add(R)
        Dim i As Integer = Pileparts.Count - 1
        P.Li.Add(New Lsection(P.Lfree + P.Lfix, i))

        P.PileInstallMethod = 1
        ' The text boxes are compared with 0.4 through implicit string-to-number conversion, so
        ' non-numeric text raises a cast exception, and And evaluates both sides. Example: a
        ' diameter of 0.9 with a height of 0.6 enables the bell, but 0.9 with 0.3 does not. In
        ' that case UseBelledCaisson keeps whatever value it already had, because this method
        ' never sets it to False.
        If DetailsExtraBox.Text > 0.4 And DetailsInputBox.Text > 0.4 Then
            P.UseBelledCaisson = True
            P.BelledDiam = DetailsExtraBox.Text
            P.BelledHeight = DetailsInputBox.Text
            P.BelledTbase = DetailsTextBox.Text
        End If
    End Sub
    ''' <summary>
    ''' Models a micropile as two concrete parts. A stiffened core combined with a steel pipe covers
    ''' the first Lhelical of length, and a grout section runs from Lhelical to the total length
    ''' Lfree + Lfix.
    ''' </summary>
    Friend Sub WizardpileMicroPile(ByRef P As MOD_Helical.Helical_Pile, ByRef Pileparts As List(Of Object))

        P.GeneralType = 0
        P.UseBelledCaisson = False

        Dim LceS As Double = P.Lfree + P.Lfix

        Dim Lciezny As String = TxtLfix1.Text
        Dim Lhelical As String = FixedLengthTextBox.Text

        Pileparts.Clear()

        'najpierw rura główna
        P.Li.Clear()
        Pileparts.Clear()

        'rura mocna stalowa
        Dim RuraMocna As SteelBeamXml.SteelBeamSection
        ' The pipe section is filled field by field: yield strength from the grade text, geometry
        ' from outer diameter and wall thickness through CalculateSteelbeamPipe, and E from the
        ' first steel entry.
        RuraMocna.Fy = CmbSteelGrade.Text
        SteelBeamHelpers.CalculateSteelbeamPipe(RuraMocna, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)
        RuraMocna.E = CountryLookup.Steel(0).ElasticModulus


        'zbrojony rdzeń mikropala
        Dim Rstiff As CircularConcreteSection
        ' DsH is the smaller of the pipe diameter and the overall diameter in ResultTextBox; it is
        ' subtracted from each section's own diameter below.
        Dim DsH As Single = Math.Min(CSng(FixedLengthTextBox3.Text), CSng(ResultTextBox.Text))

        Dim ConcreteIndex As Integer = CmbConcreteGrade.SelectedIndex
        Dim RebarsIndex As Integer = CmbRebarGrade.SelectedIndex

        SetConcRebarMaterialIndexes(ConcreteIndex, RebarsIndex)

        Rstiff = New CircularConcreteSection("Tubular stiffened core")

        Rstiff.WizardInput(FixedLengthTextBox3.Text, FixedLengthTextBox3.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, ConcreteIndex, RebarsIndex)
        ' Only the core receives the steel pipe; the grout section built below has none.
        Rstiff.WizardInputSteel(RuraMocna, False)
        Rstiff.ParametrizationConcreteSection()

        Pileparts.Add(Rstiff)
        ' Count - 1 is the index of the part just added, which links this segment to the core.
        P.Li.Add(New Lsection(Lhelical, Pileparts.Count - 1))

        Dim Rgrout As CircularConcreteSection
        Rgrout = New CircularConcreteSection("Tubular Grout")

        Rgrout.WizardInput(ResultTextBox.Text, ResultTextBox.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, ConcreteIndex, RebarsIndex)
        Rgrout.ParametrizationConcreteSection()

        Pileparts.Add(Rgrout)

        ' The constructor values are replaced at once. The bounds run from Lhelical to LceS,
        ' Increment is their difference and NonHelicalIndex points at the grout part. Example:
        ' Lhelical 4 and LceS 10 give bounds 4–10 and an Increment of 6.
        Dim ReducedSectionL As New Lsection(3, 0)
        ReducedSectionL.LowerBound = Lhelical
        ReducedSectionL.UpperBound = LceS
        ReducedSectionL.Increment = ReducedSectionL.UpperBound - ReducedSectionL.LowerBound
        ReducedSectionL.NonHelicalIndex = Pileparts.Count - 1
        P.Li.Add(ReducedSectionL)

        P.PileInstallMethod = 4
    End Sub
    ''' <summary>
    ''' Builds a caisson from a steel pipe filled with concrete around a steel profile looked up
    ''' through Dbase, then adds profile-based parts below it. How the length is split depends on
    ''' whether the total minus Lciezny still exceeds Lhelical.
    ''' </summary>
    Friend Sub WizardpileCaissonH(ByRef P As MOD_Helical.Helical_Pile, ByRef Dbase As String, ByRef Pileparts As List(Of Object))

        P.GeneralType = 0
        P.UseBelledCaisson = False

        Dim LceS As Double = P.Lfree + P.Lfix

        Dim Lciezny As String = TxtLfix1.Text
        Dim Lhelical As String = FixedLengthTextBox.Text

        Pileparts.Clear()

        'najpierw rura mocna na głowice
        P.Li.Clear()
        Pileparts.Clear()

        'rura mocna stalowa
        Dim RuraMocna As SteelBeamXml.SteelBeamSection
        RuraMocna.Fy = CmbSteelGrade.Text
        SteelBeamHelpers.CalculateSteelbeamPipe(RuraMocna, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)

        'profil stalowy na przedłuzenie
        Dim Profil As SteelBeamXml.SteelBeamSection
        RuraMocna.E = CountryLookup.Steel(0).ElasticModulus

        Profil.Fy = CmbSteelGrade.Text
        ' Profil gets its Fy first and is then passed, together with Dbase, the design-mode flag
        ' and the project unit system, to the database lookup; its E is set afterwards.
        SteelBeamXml.GetSteelBeamFromDataBaseNew(Dbase, Profil, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True)
        Profil.E = CountryLookup.Steel(0).ElasticModulus

        Dim MaxConcIndex As Integer = CmbConcreteGrade.SelectedIndex
        Dim MaxBarIndex As Integer = CmbRebarGrade.SelectedIndex

        SetConcRebarMaterialIndexes(MaxConcIndex, MaxBarIndex)

        'dzielnik rury do profilu
        If LceS - Lciezny > Lhelical Then

            Dim Rstiff As CircularConcreteSection
            Rstiff = New CircularConcreteSection("FT-Caisson Head")

            ' The concrete diameter is the pipe's inner diameter, outer minus twice the wall (0.3
            ' and 0.01 give 0.28). Rebar area, cover and bar index are all zero, so the fill has
            ' no reinforcement.
            Rstiff.WizardInput(FixedLengthTextBox3.Text - 2 * FixedLengthTextBox2.Text, 0, 0, 0, CountryLookup.Rebars(0).Name, MaxConcIndex, 0)
            ' Both steel shapes are attached to the same concrete section: the profile first with
            ' True, then the pipe with False.
            Rstiff.WizardInputSteel(Profil, True)
            Rstiff.WizardInputSteel(RuraMocna, False)
            Rstiff.ParametrizationConcreteSection()

            Pileparts.Add(Rstiff)
            P.Li.Add(New Lsection(Lhelical, Pileparts.Count - 1))
            Dim PoleProfil As BeamElement = New BeamElement("Flange")
            ' The bare profile part gets a zero diameter and a zero concrete index, so it carries
            ' only the steel section.
            PoleProfil.WizardInput(0, 0, Profil, False)
            PoleProfil.ParametrizationConcreteSection()
            Pileparts.Add(PoleProfil)
            Dim RedSecL As New Lsection(3, 0)
            RedSecL.LowerBound = Lhelical : RedSecL.UpperBound = LceS - Lciezny : RedSecL.Increment = RedSecL.UpperBound - RedSecL.LowerBound
            RedSecL.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(RedSecL)
            Dim SteelPlate As BeamElement = New BeamElement("Reinforcement")
            ' Unlike the bare profile, this part gets the overall diameter from ResultTextBox and
            ' reads CmbConcreteGrade.SelectedIndex directly.
            SteelPlate.WizardInput(ResultTextBox.Text, CmbConcreteGrade.SelectedIndex, Profil, False)
            SteelPlate.ParametrizationConcreteSection()
            Pileparts.Add(SteelPlate)
            Dim ReducedSectionL2 As New Lsection(3, 0)
            ReducedSectionL2.LowerBound = LceS - Lciezny : ReducedSectionL2.UpperBound = LceS : ReducedSectionL2.Increment = ReducedSectionL2.UpperBound - ReducedSectionL2.LowerBound
            ReducedSectionL2.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(ReducedSectionL2)

        Else
            'Jeżeli uchwyt stalowy jest dłuższy niz rura główna
            Dim Slist(5) As String
            ' The label is built from six pieces joined by String.Concat; the numeric pipe
            ' diameter and wall thickness become text when they are assigned.
            Slist(0) = GeometryHelpers.ConfigTextTwo
            Slist(1) = RuraMocna.D
            Slist(2) = " x "
            Slist(3) = RuraMocna.tP
            Slist(4) = " + RC D="
            Slist(5) = Profil.Section

            Dim Rstiff As CircularConcreteSection
            Rstiff = New CircularConcreteSection(String.Concat(Slist))

            Rstiff.WizardInput(FixedLengthTextBox3.Text - 2 * FixedLengthTextBox2.Text, 0, 0, 0, CountryLookup.Rebars(0).Name, MaxConcIndex, 0)
            Rstiff.WizardInputSteel(Profil, True)
            Rstiff.WizardInputSteel(RuraMocna, False)

            Rstiff.ParametrizationConcreteSection()

            Pileparts.Add(Rstiff)
            P.Li.Add(New Lsection(Lhelical, Pileparts.Count - 1))


            Dim ProfilFirst As BeamElement = New BeamElement(GeometryHelpers.ConfigTextTwo & ResultTextBox.Text & " + RC D=" & Profil.Section)

            ProfilFirst.WizardInput(ResultTextBox.Text, CmbConcreteGrade.SelectedIndex, Profil, False)

            ProfilFirst.ParametrizationConcreteSection()
            Pileparts.Add(ProfilFirst)


            ' A single profile segment runs from Lhelical to the total length, in place of the
            ' two-segment split of the other branch.
            Dim ReducedSectionLL As New Lsection(3, 0)
            ReducedSectionLL.LowerBound = Lhelical : ReducedSectionLL.UpperBound = LceS : ReducedSectionLL.Increment = ReducedSectionLL.UpperBound - ReducedSectionLL.LowerBound
            ReducedSectionLL.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(ReducedSectionLL)
        End If
        P.PileInstallMethod = 3
    End Sub

    ''' <summary>
    ''' Uses the same segment layout as WizardpileCaissonH, but every part is a reinforced concrete
    ''' circle and only the head sections carry the steel pipe.
    ''' </summary>
    Friend Sub WizardpileCaissonRC(ByRef P As MOD_Helical.Helical_Pile, ByRef Pileparts As List(Of Object))

        P.GeneralType = 0
        P.UseBelledCaisson = False
        Dim LceS As Double = P.Lfree + P.Lfix

        Dim Lciezny As String = TxtLfix1.Text
        Dim Lhelical As String = FixedLengthTextBox.Text

        Pileparts.Clear()

        'najpierw rura mocna na głowice
        P.Li.Clear()
        Pileparts.Clear()

        'rura stalowa
        Dim RuraMocna As SteelBeamXml.SteelBeamSection
        RuraMocna.Fy = CmbSteelGrade.Text
        SteelBeamHelpers.CalculateSteelbeamPipe(RuraMocna, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)

        RuraMocna.E = CountryLookup.Steel(0).ElasticModulus

        Dim DsH As Single = Math.Min(CSng(FixedLengthTextBox3.Text), CSng(ResultTextBox.Text))
        Dim MaxConcIndex As Integer = CmbConcreteGrade.SelectedIndex
        Dim MaxBarIndex As Integer = CmbRebarGrade.SelectedIndex

        SetConcRebarMaterialIndexes(MaxConcIndex, MaxBarIndex)

        If LceS - Lciezny > Lhelical Then

            Dim Rstiff As CircularConcreteSection
            Rstiff = New CircularConcreteSection("RC Caisson Head")

            Rstiff.WizardInput(FixedLengthTextBox3.Text, FixedLengthTextBox3.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)
            Rstiff.WizardInputSteel(RuraMocna, False)

            Rstiff.ParametrizationConcreteSection()

            Pileparts.Add(Rstiff)
            P.Li.Add(New Lsection(Lhelical, Pileparts.Count - 1))

            Dim Rstiffreduced As CircularConcreteSection
            Rstiffreduced = New CircularConcreteSection("RC Caisson Head")

            Rstiffreduced.WizardInput(FixedLengthTextBox3.Text, FixedLengthTextBox3.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)

            Rstiffreduced.ParametrizationConcreteSection()

            Pileparts.Add(Rstiffreduced)
            Dim ReducedSectionL2 As New Lsection(3, 0)
            ReducedSectionL2.LowerBound = Lhelical : ReducedSectionL2.UpperBound = LceS - Lciezny : ReducedSectionL2.Increment = ReducedSectionL2.UpperBound - ReducedSectionL2.LowerBound
            ReducedSectionL2.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(ReducedSectionL2)
            Dim Rgrout As CircularConcreteSection
            Rgrout = New CircularConcreteSection("RC Caisson Tip")

            ' The tip uses the overall diameter from ResultTextBox, with its second value reduced
            ' by DsH just as in the micropile.
            Rgrout.WizardInput(ResultTextBox.Text, ResultTextBox.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)
            Rgrout.ParametrizationConcreteSection()

            Pileparts.Add(Rgrout)

            Dim ReducedSectionL As New Lsection(3, 0)
            ReducedSectionL.LowerBound = LceS - Lciezny : ReducedSectionL.UpperBound = LceS : ReducedSectionL.Increment = ReducedSectionL.UpperBound - ReducedSectionL.LowerBound
            ReducedSectionL.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(ReducedSectionL)
        Else
            'Jeżeli uchwyt stalowy jest dłuższy niz rura główna
            Dim Rstiff As CircularConcreteSection
            Rstiff = New CircularConcreteSection("RC Caisson Head")

            Rstiff.WizardInput(FixedLengthTextBox3.Text, FixedLengthTextBox3.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)
            Rstiff.WizardInputSteel(RuraMocna, False)

            Rstiff.ParametrizationConcreteSection()

            Pileparts.Add(Rstiff)
            P.Li.Add(New Lsection(Lhelical, Pileparts.Count - 1))

            ' Despite the shared label, this part is built from the tip diameter. The else branch
            ' therefore pairs the pipe-wrapped head with one tip-diameter section running from
            ' Lhelical to the end.
            Dim ProfilFirst As CircularConcreteSection
            ProfilFirst = New CircularConcreteSection("RC Caisson Head")

            ProfilFirst.WizardInput(ResultTextBox.Text, ResultTextBox.Text - DsH + SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, MaxConcIndex, MaxBarIndex)

            ProfilFirst.ParametrizationConcreteSection()
            Pileparts.Add(ProfilFirst)


            Dim ReducedSectionLL As New Lsection(3, 0)
            ReducedSectionLL.LowerBound = Lhelical : ReducedSectionLL.UpperBound = LceS : ReducedSectionLL.Increment = ReducedSectionLL.UpperBound - ReducedSectionLL.LowerBound
            ReducedSectionLL.NonHelicalIndex = Pileparts.Count - 1
            P.Li.Add(ReducedSectionLL)

        End If
        P.PileInstallMethod = 3
    End Sub

    ''' <summary>
    ''' Builds a steel pipe pile, optionally with a lower part of another diameter. Main takes its
    ''' outer diameter from FixedLengthTextBox3, while the second pipe uses SpacingTextBox with the
    ''' same wall thickness.
    ''' </summary>
    Friend Sub WizardpileTapered(ByRef P As MOD_Helical.Helical_Pile, ByRef Pileparts As List(Of Object))
        P.GeneralType = 0
        P.UseBelledCaisson = False

        Dim Main As New BeamElement(String.Concat(GeometryHelpers.ConfigTextTwo, FixedLengthTextBox3.Text, " x ", FixedLengthTextBox2.Text))

        Dim RuraMocna As SteelBeamXml.SteelBeamSection
        RuraMocna.Fy = CmbSteelGrade.Text

        SteelBeamHelpers.CalculateSteelbeamPipe(RuraMocna, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)
        Main.WizardInput(0, 0, RuraMocna, False)
        ' Depth is set to the inner diameter, the outer diameter minus twice the wall.
        Main.Depth = FixedLengthTextBox3.Text - 2 * FixedLengthTextBox2.Text
        Main.ConcreteId = CmbConcreteGrade.SelectedIndex

        Main.ParametrizationConcreteSection()

        P.Li.Clear() : Pileparts.Clear()


        Dim MaxConcIndex As Integer = CmbConcreteGrade.SelectedIndex
        ' Because the bar index is 0, SetConcRebarMaterialIndexes never adds a rebar grade here;
        ' only a typed concrete grade can be appended.
        Dim MaxBarIndex As Integer = 0

        SetConcRebarMaterialIndexes(MaxConcIndex, MaxBarIndex)

        ' The second part is used only when its length is above 0.4 and below the total. Example:
        ' a total of 10 and a length of 3 give a Main segment of 7 and a second segment of 3. A
        ' length of 10 or of 0.3 leaves a single full-length Main segment.
        If InputTextBox2.Text > 0.4 And InputTextBox2.Text < P.Lfree + P.Lfix Then
            Dim Tapered As BeamElement
            Tapered = New BeamElement(String.Concat(GeometryHelpers.ConfigTextTwo, SpacingTextBox.Text, " x ", FixedLengthTextBox2.Text))
            Dim RuraMocnata As SteelBeamXml.SteelBeamSection
            RuraMocnata.Fy = CmbSteelGrade.Text
            SteelBeamHelpers.CalculateSteelbeamPipe(RuraMocnata, SpacingTextBox.Text, FixedLengthTextBox2.Text)
            Tapered.WizardInput(0, 0, RuraMocnata, False)
            Tapered.Depth = SpacingTextBox.Text - 2 * FixedLengthTextBox2.Text
            Tapered.ConcreteId = MaxConcIndex

            Tapered.ParametrizationConcreteSection()

            Pileparts.Add(Main)
            P.Li.Add(New Lsection(P.Lfree + P.Lfix - InputTextBox2.Text, Pileparts.Count - 1))

            Pileparts.Add(Tapered)
            P.Li.Add(New Lsection(InputTextBox2.Text, Pileparts.Count - 1))

            P.Li(1).LowerBound = P.Li(0).UpperBound
            P.Li(1).UpperBound = P.Li(1).LowerBound + P.Li(1).Increment

            P.Li(1).IsTampered = True
            P.Li(1).NonHelicalIndex = Pileparts.Count - 1
        Else
            Pileparts.Add(Main)
            P.Li.Add(New Lsection(P.Lfree + P.Lfix, Pileparts.Count - 1))
        End If
        P.PileInstallMethod = 2
    End Sub

    ''' <summary>
    ''' Timber version of the same layout: a circular timber section with its diameter from
    ''' DetailTextBox. It can be followed by a second diameter, from SpacingTextBox, over the last
    ''' InputTextBox2 of length, with the same 0.4 lower limit.
    ''' </summary>
    Friend Sub WizardpileTimber(ByRef P As MOD_Helical.Helical_Pile, ByRef Pileparts As List(Of Object))
        P.GeneralType = 0
        P.UseBelledCaisson = False

        Dim Main As New CircularSection("Timber Pile")
        Main.Diameter = DetailTextBox.Text
        Main.TimberId = CmbTimberGrade.SelectedIndex
        Main.ParametrizationConcreteSection()
        P.Li.Clear() : Pileparts.Clear()
        If InputTextBox2.Text > 0.4 And InputTextBox2.Text < P.Lfree + P.Lfix Then
            Dim Tapered As New CircularSection("Tapered Timber Pile")

            Tapered.Diameter = SpacingTextBox.Text
            Tapered.TimberId = CmbTimberGrade.SelectedIndex

            Tapered.ParametrizationConcreteSection()
            Pileparts.Add(Main)
            P.Li.Add(New Lsection(P.Lfree + P.Lfix - InputTextBox2.Text, Pileparts.Count - 1))

            Pileparts.Add(Tapered)
            P.Li.Add(New Lsection(InputTextBox2.Text, Pileparts.Count - 1))

            ' Chains the bounds the same way as the tapered steel pile, but this method does not
            ' set NonHelicalIndex on the second segment.
            P.Li(1).LowerBound = P.Li(0).UpperBound
            P.Li(1).UpperBound = P.Li(1).LowerBound + P.Li(1).Increment

            P.Li(1).IsTampered = True
        Else
            Pileparts.Add(Main)
            P.Li.Add(New Lsection(P.Lfree + P.Lfix, Pileparts.Count - 1))
        End If
        P.PileInstallMethod = 2
    End Sub

    ''' <summary>
    ''' Both indexes are ByRef. A negative index, meaning nothing was picked from the list, is
    ''' replaced by the index of a newly appended material entry, so callers must go on to use the
    ''' variables they passed.
    ''' </summary>
    Friend Sub SetConcRebarMaterialIndexes(ByRef ConcreteIndex As Integer, ByRef BarIndex As Integer)

        If ConcreteIndex < 0 Then 'no grade picked from the list: add the typed one
            Dim LastIndex As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(0)
            ' ReDim Preserve grows the project array by one and keeps the existing entries. Every
            ' call without a selection appends a fresh entry, even when the same text was added
            ' before.
            ReDim Preserve CountryLookup.Project3D.Concrete(LastIndex + 1)
            ' Copy_Material is called with the last entry and the new slot; afterwards only the
            ' strength and name of the new slot are set.
            MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(LastIndex), CountryLookup.Project3D.Concrete(LastIndex + 1))
            CountryLookup.Project3D.Concrete(LastIndex + 1).CompressiveStrength = CmbConcreteGrade.Text
            CountryLookup.Project3D.Concrete(LastIndex + 1).Name = CountryLookup.Concrete(LastIndex + 1).CompressiveStrength.ToString
            ConcreteIndex = LastIndex + 1
        End If

        If BarIndex < 0 Then
            Dim LastIndex As Integer = CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
            ReDim Preserve CountryLookup.Project3D.RebarSteel(LastIndex + 1)
            MaterialRoutines.Copy_Material(CountryLookup.Project3D.RebarSteel(LastIndex), CountryLookup.Project3D.RebarSteel(LastIndex + 1))

            ' The typed rebar text goes both into the first stress value and into the base
            ' strength.
            CountryLookup.Project3D.RebarSteel(LastIndex + 1).Stresses(0) = CmbRebarGrade.Text
            CountryLookup.Project3D.RebarSteel(LastIndex + 1).BaseStrength = CmbRebarGrade.Text
            CountryLookup.Project3D.RebarSteel(LastIndex + 1).Name = CountryLookup.RebarSteel(LastIndex + 1).BaseStrength.ToString
            BarIndex = LastIndex + 1
        End If
    End Sub


#Region "IRREGULAR PILE - DIFFERENT PROFILES"
    Private Sub CBX_PipeSections_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CmbPipeSections.SelectedIndexChanged
        Dim item As String = CStr(CmbPipeSections.SelectedItem)
        ' CStr of a missing selection gives Nothing, so PipeSectionEnter runs only when an item is
        ' actually selected.
        If (item IsNot Nothing) Then
            PipeSectionEnter(item)
        End If

    End Sub

    Private Sub CBX_PipeSections_keypressed(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CmbPipeSections.KeyPress
        ' KeyPress fires before the key reaches the box, so Txt holds the text without the current
        ' key. The .Text call on sender is late-bound, which relies on Option Strict Off.
        Dim Txt As String = (sender.Text)
        Txt = Txt.ToUpper
        ' The space key is never typed. Instead, all existing spaces are removed, the uppercased
        ' text is written back and e.Handled discards the space.
        If e.KeyChar.ToString = " " Then
            Txt = Txt.Replace(" ", "")
            sender.Text = Txt
            e.Handled = True
            Exit Sub
        End If

        ' Enter commits the uppercased text to the box and looks up that section. For any other
        ' key the uppercased copy is discarded and the key passes through unchanged.
        If e.KeyChar = ControlChars.Cr Then
            CmbPipeSections.Text = Txt
            PipeSectionEnter(Txt)
        End If
    End Sub
#End Region

End Class
