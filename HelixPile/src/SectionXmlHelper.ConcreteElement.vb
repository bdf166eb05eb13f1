Partial Module SectionXmlHelper

    ''' <summary>
    ''' A reinforced concrete frame element (beam or column) of the concrete design: its geometry,
    ''' the concrete sections along it, the forces at its stations and load cases, the reinforcement
    ''' that the design places and the detailed sections that the capacity checks read.
    ''' Type: 1 beam, 0 column (as SetDefaultBeam/SetDefaultColumn set it).
    ''' </summary>
    Public Class ConcreteElement

        Public Label As String
        Public Type As Integer
        Public Grade As Integer                 'element id, matched against the connected elements of a joint
        Public MaterialIndex As Integer         'index of the section in the section library
        Public MaterialTable(,) As String
        Public LayoutType As Integer            'reinforcement layout of the section (omega charts)

        'geometry
        Public Length As Double
        Public Rotation As Double
        Public Node_index1 As Integer
        Public Node_index2 As Integer
        Public StartNode As SlabReinforcement.SlabPoint
        Public EndNode As SlabReinforcement.SlabPoint
        Public Parameter1 As Double
        Public Parameter2 As Double
        Public Parameter3 As Double
        Public IsFixed As Boolean

        'shear reinforcement layout
        Public L_first_bar_Start As Double
        Public L_first_bar_End As Double
        Public L_offser_Start As Double
        Public L_offset_End As Double
        Public Lcrit_Start As Double
        Public Lcrit_End As Double
        Public SpacingValue As Double
        Public Offsets() As Double

        'sections and forces
        Public ConcreteSections() As SectionModule.ConcreteSection
        Public DetailedSections() As SectionAnalysis.SectionState
        Public TopLoads As New List(Of ElementForces)       'forces at the stations (0 to 3) along the element
        Public BottomLoads As New List(Of ElementForces)
        Public LoadCaseM As ElementForces
        Public LoadCaseN As ElementForces
        Public LoadCaseO As ElementForces
        Public LoadCaseP As ElementForces
        Public LoadCaseQ As ElementForces
        Public LoadCaseR As ElementForces
        Public ExternalResistances() As EndResistance
        Public Loads_Defined As Boolean

        'longitudinal reinforcement
        Public Flags() As Boolean               'True where a section takes top reinforcement
        Public TopSections As Double            'required As, top
        Public MidSections As Double            'required As, span
        Public BottomSections As Double         'required As, bottom
        Public RequiredAs1 As Double
        Public RequiredAs2 As Double
        Public s As Double                      'required As of the column at its first end section
        Public u As Double                      'required As of the column at its second end section
        Public CornerRebar As SlabDesign.Rebar
        Public SideRebar As SlabDesign.Rebar
        Public Rmin As SlabDesign.Rebar
        Public Rmax As SlabDesign.Rebar

        'state
        Public Is_Selected As Boolean
        Public Is_Active As Boolean
        Public IsCalculated As Boolean

        ''' <summary>Moment resistances given from outside the section analysis, at the element ends.</summary>
        Public Class EndResistance
            Public Va As Double         'resistance for the top (hogging) moment
            Public Vb As Double         'resistance for the bottom (sagging) moment
        End Class

        Public Sub New()
            Me.New(1)
        End Sub

        Public Sub New(ByVal ElementType As Integer)
            Type = ElementType
            Label = ""
            StartNode = New SlabReinforcement.SlabPoint()
            EndNode = New SlabReinforcement.SlabPoint()
            ReDim ConcreteSections(3)
            For i As Integer = 0 To 3
                ConcreteSections(i) = New SectionModule.ConcreteSection(If(ElementType = 1, 0, 1))
            Next
            For i As Integer = 0 To 3
                TopLoads.Add(New ElementForces())
                BottomLoads.Add(New ElementForces())
            Next
            LoadCaseM = New ElementForces() : LoadCaseN = New ElementForces() : LoadCaseO = New ElementForces()
            LoadCaseP = New ElementForces() : LoadCaseQ = New ElementForces() : LoadCaseR = New ElementForces()
            ReDim Flags(3)
            MaterialTable = New String(0, 0) {}
        End Sub

        ''' <summary>A full copy: sections, forces and nodes are copied, not shared.</summary>
        Public Function Clone() As ConcreteElement
            Dim c As ConcreteElement = DirectCast(Me.MemberwiseClone(), ConcreteElement)
            If StartNode IsNot Nothing Then c.StartNode = StartNode.Clone()
            If EndNode IsNot Nothing Then c.EndNode = EndNode.Clone()
            If ConcreteSections IsNot Nothing Then
                c.ConcreteSections = New SectionModule.ConcreteSection(ConcreteSections.GetUpperBound(0)) {}
                For i As Integer = 0 To ConcreteSections.GetUpperBound(0)
                    If ConcreteSections(i) Is Nothing Then Continue For
                    c.ConcreteSections(i) = New SectionModule.ConcreteSection(ConcreteSections(i).Type)
                    SectionModule.CopySections(ConcreteSections(i), c.ConcreteSections(i))
                Next
            End If
            c.TopLoads = CloneForces(TopLoads)
            c.BottomLoads = CloneForces(BottomLoads)
            If LoadCaseM IsNot Nothing Then c.LoadCaseM = LoadCaseM.Clone()
            If LoadCaseN IsNot Nothing Then c.LoadCaseN = LoadCaseN.Clone()
            If LoadCaseO IsNot Nothing Then c.LoadCaseO = LoadCaseO.Clone()
            If LoadCaseP IsNot Nothing Then c.LoadCaseP = LoadCaseP.Clone()
            If LoadCaseQ IsNot Nothing Then c.LoadCaseQ = LoadCaseQ.Clone()
            If LoadCaseR IsNot Nothing Then c.LoadCaseR = LoadCaseR.Clone()
            If Offsets IsNot Nothing Then c.Offsets = DirectCast(Offsets.Clone(), Double())
            If Flags IsNot Nothing Then c.Flags = DirectCast(Flags.Clone(), Boolean())
            If MaterialTable IsNot Nothing Then c.MaterialTable = DirectCast(MaterialTable.Clone(), String(,))
            If ExternalResistances IsNot Nothing Then c.ExternalResistances = DirectCast(ExternalResistances.Clone(), EndResistance())
            Return c
        End Function

        Private Shared Function CloneForces(ByRef f As List(Of ElementForces)) As List(Of ElementForces)
            If f Is Nothing Then Return Nothing
            Dim r As New List(Of ElementForces)
            For Each item In f
                r.Add(If(item Is Nothing, Nothing, item.Clone()))
            Next
            Return r
        End Function

        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Length *= U.L
            L_first_bar_Start *= U.L : L_first_bar_End *= U.L
            L_offser_Start *= U.L : L_offset_End *= U.L
            Lcrit_Start *= U.L : Lcrit_End *= U.L
            SpacingValue *= U.L
            If DoRound Then
                Length = Math.Round(Length, U.h)
                L_first_bar_Start = Math.Round(L_first_bar_Start, U.h) : L_first_bar_End = Math.Round(L_first_bar_End, U.h)
                L_offser_Start = Math.Round(L_offser_Start, U.h) : L_offset_End = Math.Round(L_offset_End, U.h)
                Lcrit_Start = Math.Round(Lcrit_Start, U.h) : Lcrit_End = Math.Round(Lcrit_End, U.h)
                SpacingValue = Math.Round(SpacingValue, U.h)
            End If
            If Offsets IsNot Nothing Then UnitConversions.UnitsConvertArray(Offsets, U.L, U.rF, DoRound)
            If StartNode IsNot Nothing Then StartNode.ModifyUnits(U, DoRound)
            If EndNode IsNot Nothing Then EndNode.ModifyUnits(U, DoRound)
            If ConcreteSections IsNot Nothing Then
                For Each el In ConcreteSections
                    If el IsNot Nothing Then el.ModifyUnits(U, DoRound)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds the detailed (analysed) sections of the element. Where the element holds no
        ''' sections yet, they are taken from the library at MaterialIndex first.
        ''' </summary>
        Public Sub Generate_DetailedSections(ByRef Sections() As SectionModule.ConcreteSection, ByVal RebarMode As Integer, ByVal IsVertical As Boolean,
                                             ByVal HasStirrups As Boolean, ByVal CriticalRebar As Boolean, ByRef Calculator As ShearDesign.ShearCalculator,
                                             ByRef VertRebarCount As Integer, ByRef CodeIndex As Integer,
                                             ByRef Fcds() As MaterialRoutines.Material, ByRef Fyds() As MaterialRoutines.Material,
                                             ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)
            If ConcreteSections Is Nothing AndAlso Sections IsNot Nothing Then
                MaterialIndex = Math.Min(MaterialIndex, Sections.GetUpperBound(0))
                If Type = 1 Then
                    Calculator.Pass_Sections_to_Beams(Me, MaterialIndex, Sections, Info)
                Else
                    Calculator.Pass_Sections_to_Columns(Me, MaterialIndex, Sections, Info)
                End If
            End If
            Generate_DetailedSectionsSimple(RebarMode, IsVertical, HasStirrups, CriticalRebar, Calculator, VertRebarCount, CodeIndex, Fcds, Fyds, Info, Project)
        End Sub

        ''' <summary>Builds the detailed sections from the sections that the element holds.</summary>
        Public Sub Generate_DetailedSectionsSimple(ByVal RebarMode As Integer, ByVal IsVertical As Boolean,
                                                   ByVal HasStirrups As Boolean, ByVal CriticalRebar As Boolean, ByRef Calculator As ShearDesign.ShearCalculator,
                                                   ByRef VertRebarCount As Integer, ByRef CodeIndex As Integer,
                                                   ByRef Fcds() As MaterialRoutines.Material, ByRef Fyds() As MaterialRoutines.Material,
                                                   ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)
            If ConcreteSections Is Nothing Then Exit Sub
            Calculator.Generate_DetailedSections(Me, ConcreteSections)
            For i As Integer = 0 To ConcreteSections.GetUpperBound(0)
                If ConcreteSections(i) Is Nothing Then Continue For
                DetailedSections(i).SetFromConcreteSection(ConcreteSections(i), DetailedSections(i).Area, CriticalRebar, False, IsVertical,
                                                           VertRebarCount, HasStirrups, RebarMode, Fcds, Fyds, Info, Project)
            Next
        End Sub

        ''' <summary>
        ''' Bending resistances of the given section under the axial force N: the hogging (top) and
        ''' sagging (bottom) resistance, at the start and at the end of the element.
        ''' </summary>
        Public Sub ReturnBendingCapacity_XX_YY(ByRef Section As SectionModule.ConcreteSection, ByVal N As Double, ByVal VectorIsPositive As Boolean,
                                               ByRef MtopStart As Double, ByRef MbotStart As Double, ByRef MtopEnd As Double, ByRef MbotEnd As Double,
                                               ByRef VertRebarCount As Integer, ByRef CodeIndex As Integer,
                                               ByRef Stirrups() As MaterialRoutines.Material, ByRef Ties() As MaterialRoutines.Material,
                                               ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)
            Dim Mpos As Double, Mneg As Double
            SectionModule.DetermineAllowableMomentsFromEnvelope(Section, Mpos, Mneg, N, VectorIsPositive)
            MtopStart = Math.Abs(Mneg) : MtopEnd = MtopStart
            MbotStart = Math.Abs(Mpos) : MbotEnd = MbotStart
        End Sub

        ''' <summary>
        ''' Places in the section the bars of its top layer's size that give at least RequiredAs,
        ''' no fewer than one bar a face; Symmetric gives every face the same count.
        ''' </summary>
        Public Sub SetBarsFromAutoDesign(ByVal Symmetric As Boolean, ByVal RequiredAs As Double, ByRef Section As SectionModule.ConcreteSection,
                                         ByRef Calculator As ShearDesign.ShearCalculator, ByRef Info As ProjectInfoHelper.ProjectInfo2)
            If Section Is Nothing OrElse Section.RStop Is Nothing OrElse Section.RStop.Length = 0 Then Exit Sub
            Dim bar As SlabDesign.Rebar = Section.RStop(0).Bar
            If bar.SteelArea <= 0 Then Exit Sub

            Dim faces As New List(Of SectionModule.RebarGroup())
            faces.Add(Section.RStop)
            If Section.Type <> 1 Then
                For Each f In {Section.RSbot, Section.RSleft, Section.RSright}
                    If f IsNot Nothing AndAlso f.Length > 0 Then faces.Add(f)
                Next
            End If

            Dim n As Integer = CInt(Math.Ceiling(RequiredAs / bar.SteelArea))
            n = Math.Max(n, faces.Count)
            If Symmetric AndAlso n Mod faces.Count <> 0 Then n += faces.Count - n Mod faces.Count

            For k As Integer = 0 To faces.Count - 1
                Dim count As Integer = n \ faces.Count + If(k < n Mod faces.Count, 1, 0)
                Dim layer As SectionModule.RebarGroup = faces(k)(0)
                layer.Bar = bar
                layer.Position2 = count
                layer.SteelArea = count * bar.SteelArea
                For j As Integer = 1 To faces(k).GetUpperBound(0)
                    faces(k)(j).Position2 = 0
                    faces(k)(j).SteelArea = 0
                Next
            Next
        End Sub

        ''' <summary>
        ''' The moments and axial forces of the element's loads, with their names and indexes:
        ''' Mode 0 the load cases M to R, Mode 1 the top stations, else the bottom stations.
        ''' Axis 0 takes Mxx, else Myy.
        ''' </summary>
        Public Sub GenerateLoadMomentAxialArrays(ByRef Moments() As Double, ByRef Axials() As Double, ByRef Names() As String, ByRef Indexes() As Integer,
                                                 ByVal Mode As Integer, ByVal Axis As Integer)
            Dim loads As New List(Of ElementForces), labels As New List(Of String)
            Select Case Mode
                Case 0
                    Dim cases() As ElementForces = {LoadCaseM, LoadCaseN, LoadCaseO, LoadCaseP, LoadCaseQ, LoadCaseR}
                    Dim caseNames() As String = {"M", "N", "O", "P", "Q", "R"}
                    For i As Integer = 0 To cases.GetUpperBound(0)
                        If cases(i) IsNot Nothing Then loads.Add(cases(i)) : labels.Add(caseNames(i))
                    Next
                Case Else
                    Dim stations As List(Of ElementForces) = If(Mode = 1, TopLoads, BottomLoads)
                    If stations IsNot Nothing Then
                        For i As Integer = 0 To stations.Count - 1
                            If stations(i) IsNot Nothing Then loads.Add(stations(i)) : labels.Add(CStr(i))
                        Next
                    End If
            End Select
            If loads.Count = 0 Then
                Moments = Nothing : Axials = Nothing : Names = Nothing : Indexes = Nothing
                Exit Sub
            End If
            ReDim Moments(loads.Count - 1), Axials(loads.Count - 1), Names(loads.Count - 1), Indexes(loads.Count - 1)
            For i As Integer = 0 To loads.Count - 1
                Moments(i) = If(Axis = 0, loads(i).Mxx, loads(i).Myy)
                Axials(i) = loads(i).N
                Names(i) = labels(i)
                Indexes(i) = i
            Next
        End Sub

    End Class

    ''' <summary>Copies the element a into b (a full copy, see ConcreteElement.Clone).</summary>
    Public Sub Copy_Concrete_Elements(ByVal a As ConcreteElement, ByRef b As ConcreteElement)
        If a Is Nothing Then b = Nothing : Exit Sub
        b = a.Clone()
    End Sub

End Module
