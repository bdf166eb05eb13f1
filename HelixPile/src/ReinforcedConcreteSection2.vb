''' <summary>
''' Pile Design Section Class
''' </summary>
Friend Class ReinforcedConcreteSection2
    Inherits HelixPile.ParentSection
    Public SectionType As Integer = 2
    ''' <summary>
    ''' Depth is used as the circle diameter in the area, inertia and mass formulas, and as the
    ''' across-flats width when the octagon side Depth / (√2 + 1) is derived. CoverDepth is passed
    ''' as the centre coordinate of the longitudinal bar group.
    ''' </summary>
    Public Depth, CoverDepth, hcClear As Single
    Public ClearanceType As Integer
    ''' <summary>
    ''' Along is the area of one longitudinal bar, not the total. Wherever a bar diameter is needed
    ''' it is recovered as √(4·Along/π), so Along = 314.16 gives 20. Nlong is the bar count.
    ''' </summary>
    Public Nlong, Along, Nbundle As Single
    ''' <summary>
    ''' Atrans is the area of one transverse bar, and its diameter is derived the same way as for
    ''' Along. Strans is the spacing set by the constructor.
    ''' </summary>
    Public Atrans, Strans As Single
    ''' <summary>
    ''' Ieq and Aeq are caches that getI, getA and getAbearing overwrite on every call. The XML
    ''' writer saves whatever the most recent of those calls left here.
    ''' </summary>
    Public Ieq As Single
    Public Aeq As Single
    Public ConcreteId As Integer
    Public SteelRebarId As Integer
    Public nameLong, nameTrans As String
    Public ShearSpace As Double
    ''' <summary>
    ''' SectionConcreteSection is rebuilt from scratch by ParametrizationConcreteSection and is the
    ''' source for the detailed analyses and for unit conversion.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    ''' <summary>
    ''' DetailedSection and DetailedSectionYY stay Nothing until
    ''' ParametrizationConcreteDetailedSection runs. GetChecks and GetChecksYY depend on them.
    ''' </summary>
    Friend DetailedSection As SectionAnalysis.SectionState
    ''' <summary>
    ''' ConcreteSectionCopy is a separate copy of SectionConcreteSection, so the YY analysis
    ''' prepares its own material values without touching the primary section object.
    ''' </summary>
    Friend ConcreteSectionCopy As SectionModule.ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    'user defined reinforcement configuration
    Public hasUserDefinedReinforcement As Boolean
    Public UserRebars As New List(Of SectionModule.ReinforcementLayer)
    Public hasSteelBeams As Boolean
    Public PositionedBeams As New List(Of SectionModule.PositionedSteelBeam)
    Public Prestress As New SectionModule.PrestressParameters
    'Graphics
    Public GraphicsConcrete As New HelixPile.GraphicsConcreteOCta
    Public GraphicsConcreteSide As New HelixPile.GraphicsConcreteOctaSide
    Public numVertex As Integer = 73
    Public numIndices As Integer = 70
    Public numSideNdices As Integer = 174
    Public numWireIndices As Integer = 27
    Public numWireSideIndices As Integer = 27

    ''' <summary>
    ''' Name is assigned first because ParametrizationConcreteSection copies it into the analysis
    ''' section. The bar names and areas come from entries 3 and 1 of the shared rebar catalogue, so
    ''' the catalogue must hold at least four entries. The last step builds SectionConcreteSection
    ''' from these defaults, so a fresh object is ready for analysis without further calls.
    ''' </summary>
    Public Sub New(ByVal sectionName)
        Me.Name = sectionName
        ConcreteId = 0
        nameLong = MOD_Concrete.Rebars(3).Name
        nameTrans = MOD_Concrete.Rebars(1).Name
        SteelRebarId = 0
        Depth = 1000 'diameter
        CoverDepth = 150 'recoprimento
        Nlong = 17  'N° barras long
        Along = CSng(MOD_Concrete.Rebars(3).SteelArea)
        Nbundle = 1 'N° feixes
        Atrans = MOD_Concrete.Rebars(1).SteelArea
        Strans = 200 'transversal rebar spacing
        ShearSpace = 500
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' The material indexes are clamped to the upper bound of the project's concrete and
    ''' rebar-steel arrays. An index above the bound drops to the last entry, while a negative index
    ''' is left as it is.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SteelRebarId = Math.Min(SteelRebarId, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, CountryLookup.Project3D.Concrete.GetUpperBound(0))
    End Function

    Public Overrides Function getE()
        Return CountryLookup.Concrete(ConcreteId).E
    End Function

    ''' <summary>
    ''' The base value is π·D⁴/64 scaled by 1.1151. Each positioned beam adds its transformed
    ''' contribution, weighted by the ratio of the beam's E to the concrete E held in n. The bracket
    ''' applies the rotated-axis rule, (Ixx+Iyy)/2 + (Ixx−Iyy)/2·cos 2θ, plus the parallel-axis term
    ''' A·y² about the centre. For example, Ixx = 100, Iyy = 20 and a rotation of 90° give 60 − 40 =
    ''' 20, which is Iyy. Unlike getA, interior beams are included here.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal a As Single = 1, Optional ByVal b As Integer = 0, Optional ByVal c As Boolean = False)
        Ieq = Math.PI / 4 * Depth ^ 2 / 16 * Depth ^ 2 * 1.1151
        If hasSteelBeams Then
            Dim n As Single = CountryLookup.Concrete(ConcreteId).E
            Dim Ene As Single
            Dim Ixx, Iyy, delta, rotationRad As Single
            For i As Integer = 1 To PositionedBeams.Count
                Ene = PositionedBeams(i - 1).SteelSection.E
                Ixx = PositionedBeams(i - 1).SteelSection.Ixx
                Iyy = PositionedBeams(i - 1).SteelSection.Iyy
                ' The rotation is stored in degrees and converted to radians here, since Math.Cos
                ' expects radians.
                rotationRad = PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2
                delta = PositionedBeams(i - 1).SteelSection.A
                Ieq += Ene / n * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Math.Cos(2 * rotationRad) + delta * PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If
        Return Ieq
    End Function

    ''' <summary>
    ''' The base value is the full circle area, π·D²/4, which is 785 398 for D = 1000. Each beam
    ''' that is not interior adds its own area scaled by the ratio of its E to the concrete E. The
    ''' arguments are ignored.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal includeSoil As Boolean = False, Optional ByVal Phi As Single = 1,
                                   Optional ByVal FlangeFace As Integer = 0, Optional ByVal Reduced As Boolean = False)
        Aeq = Math.PI / 4 * Depth ^ 2
        If hasSteelBeams Then
            Dim n As Single = CountryLookup.Concrete(ConcreteId).E
            Dim ene As Single
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then
                    ene = PositionedBeams(i - 1).SteelSection.E
                    Aeq += ene / n * PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If
        Return Aeq
    End Function

    ''' <summary>
    ''' This follows the same path as getA, but the beam areas are added without the modular ratio,
    ''' so it gives a plain geometric area. It also overwrites Aeq.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal includeSoil As Boolean = False, Optional ByVal Phi As Single = 1,
                                          Optional ByVal FlangeFace As Integer = 0, Optional ByVal Reduced As Boolean = False)
        Aeq = Math.PI / 4 * Depth ^ 2
        If hasSteelBeams Then
            Dim n As Single = CountryLookup.Concrete(ConcreteId).E
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then
                    Aeq += PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If
        Return Aeq
    End Function

    Public Overrides Function getAbearingSoil(Optional ByVal includeSoil As Boolean = False)
        Return 0
    End Function

    Public Overrides Function getOmega(Optional ByRef includeSoil As Object = False, Optional ByRef FlangeFace As Object = 0, Optional ByRef Reduced As Object = 0)
        Return 0
    End Function

    ''' <summary>
    ''' The elastic section receives the scaled area, E and inertia, and the same inertia is passed
    ''' for both axes. The mass is scaled by lambda, and getD is used for both depths. Calling getA
    ''' and getI here refreshes the Aeq and Ieq caches as a side effect.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal sectionName As Object, ByVal lambda As Object, ByVal gammaA As Object,
                                                ByVal gammaE As Object, ByVal gammaI As Object, Optional ByVal includeSoil As Object = False,
                                                Optional ByRef FlangeFace As Object = 0, Optional ByRef Reduced As Object = 1)
        Dim sezF As New HelixPile.ElasticSection
        sezF.inputElastic(sectionName, lambda * getA(True),
                          gammaE * getE, gammaI * getI(),
                          gammaI * getI(), getMass * lambda,
                          gammaA * getD(), gammaA * getD())
        Return sezF
    End Function

    ''' <summary>
    ''' The result is 0 as soon as any beam that is not interior exists, and 1 otherwise, including
    ''' when there are no beams at all.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then Return 0
            Next
            Return 1
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' The result is the larger of Depth and the D of each beam that is not interior and whose type
    ''' is not 0. In GenerateSection, type 0 is the profile sent through InputIbeam, so those
    ''' profiles never enlarge the result.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal phi As Single = 1, Optional ByVal rotation As Integer = 0, Optional ByVal reduced As Boolean = False)
        Dim largestD As Single = Depth
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso Not PositionedBeams(i - 1).SteelSection.Type = 0 Then largestD = Math.Max(largestD, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return largestD
    End Function


    ''' <summary>
    ''' The logic is identical to getD, so the side depth always equals the front depth for this
    ''' section.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal phi As Single = 1, Optional ByVal rotation As Integer = 0, Optional ByVal reduced As Boolean = False)
        Dim largestD As Single = Depth
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso Not PositionedBeams(i - 1).SteelSection.Type = 0 Then largestD = Math.Max(largestD, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return largestD
    End Function

    ''' <summary>
    ''' The base value is 8·Depth/(√2 + 1), the perimeter of a regular octagon whose across-flats
    ''' width is Depth. For Depth = 1000 the side is about 414.2 and the perimeter about 3313.7. A
    ''' qualifying beam replaces this only if its steelBeamPerimeter is larger.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal phi As Single = 1, Optional ByVal rotation As Integer = 0, Optional ByVal reduced As Boolean = False)
        Dim yy As Single = Depth / (Math.Sqrt(2) + 1) * 8
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso Not PositionedBeams(i - 1).SteelSection.Type = 0 Then yy = Math.Max(yy, steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
            Next
        End If
        Return yy
    End Function

    ''' <summary>
    ''' The argument l is not used, and the result is the area from getA(True), which also updates
    ''' Aeq.
    ''' </summary>
    Public Function getVolume(ByRef l) As Object
        Return getA(True)
    End Function

    ''' <summary>
    ''' The clone is a CircularConcreteSection, so Depth is stored as its Diameter and CoverDepth as
    ''' its Height. The reinforcement layers and beams are copied item by item through the copy
    ''' helpers rather than by sharing the lists. The clone's own parametrization is called last, so
    ''' its analysis section reflects the copied values.
    ''' </summary>
    Public Overrides Function cloneMe()
        Dim neClone As New CircularConcreteSection(Name)
        neClone.SectionType = SectionType
        neClone.Diameter = Depth
        neClone.Height = CoverDepth
        neClone.hcClear = hcClear
        neClone.ClearanceType = ClearanceType
        neClone.Nlong = Nlong
        neClone.Along = Along
        neClone.Nbundle = Nbundle
        neClone.Atrans = Atrans
        neClone.Strans = Strans
        neClone.nameLong = nameLong
        neClone.nameTrans = nameTrans
        neClone.ConcreteId = ConcreteId
        neClone.SteelRebarId = SteelRebarId
        neClone.ShearSpace = ShearSpace
        neClone.hasUserDefinedReinforcement = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            For i As Integer = 1 To UserRebars.Count
                neClone.UserRebars.Add(copyReinforcmentLayer(UserRebars(i - 1)))
            Next
        End If
        neClone.hasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                neClone.PositionedBeams.Add(copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If
        ' Copy is called on this object's Prestress with the clone's Prestress as the target. The
        ' same direction is used in ParametrizationFromConcreteSection.
        Me.Prestress.Copy(neClone.Prestress)
        neClone.ParametrizationConcreteSection()
        Return neClone
    End Function


    Public Overrides Sub DrawSection(ByRef a As PictureBox,
                                     ByRef b As Graphics, Optional ByVal unitSize As Single = 1, Optional ByVal RotationType As Integer = 0,
                                     Optional ByVal reduced As Boolean = False)
        GraphicsConcrete.define(a, a.BackColor, False, 0)
        ' The graphics receive the diameter, the octagon side, the cover and the bar diameter
        ' recovered from Along as √(4·Along/π). Nbundle is passed in two argument positions.
        GraphicsConcrete.inputDrawdata(Depth, Depth / (Math.Sqrt(2) + 1), CoverDepth, Nbundle, Nlong, Math.Sqrt(Along * 4 / Math.PI), Nbundle, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, Prestress)
        GraphicsConcrete.rendering(b)

    End Sub

    Public Overrides Sub DrawSide(ByRef a As PictureBox, ByRef c As Graphics,
                                  ByRef d As BufferedGraphics, ByVal x As Single, ByVal sy As Single, ByVal sideDepth As Single,
                                  ByVal cut As Single, ByVal height As Single, ByVal ArrowPosition As Single,
                                  Optional ByVal reduced As Boolean = False, Optional ByVal RotationType As Integer = 0)
        GraphicsConcreteSide.define(a, a.BackColor, True, d)
        ' Both lengths are multiplied by GeneralInfo.x so that the side view is drawn in the
        ' project's display units.
        GraphicsConcreteSide.inputDrawdata(Depth * MOD_3D_Project.GeneralInfo.x, Depth / (Math.Sqrt(2) + 1) * MOD_3D_Project.GeneralInfo.x, x, sy, ArrowPosition, sideDepth, cut, height)
        GraphicsConcreteSide.Draw()
    End Sub

    ''' <summary>
    ''' Values are written through implicit string conversion in the current culture, and
    ''' ReadFromXML parses them back with CSng, CInt and CBool. The element names here must
    ''' therefore stay in step with the Case labels there. The lists are written only when their
    ''' flag is True.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("rectangularSection")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("sType", SectionType)
        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name)
        x.WriteElementString("D", Depth)
        x.WriteElementString("hc", CoverDepth)
        x.WriteElementString("Nlong", Nlong)
        x.WriteElementString("Along", Along)
        x.WriteElementString("Nbundle", Nbundle)
        x.WriteElementString("Atrans", Atrans)
        x.WriteElementString("Strans", Strans)
        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)
        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)
        x.WriteElementString("nameLong", nameLong)
        x.WriteElementString("nameTrans", nameTrans)
        x.WriteElementString("ShearSpace", ShearSpace)
        x.WriteElementString("ClearanceType", ClearanceType)
        x.WriteElementString("hcClear", hcClear)
        x.WriteElementString("hasUserDefinedReinforcement", hasUserDefinedReinforcement)
        If hasUserDefinedReinforcement Then
            For i As Integer = 1 To UserRebars.Count
                WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))
            Next
        End If
        x.WriteElementString("hasSteelBeams", hasSteelBeams)
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                WritePositionedSteelBeamXML(PositionedBeams(i - 1), x, ID)
            Next
        End If
        Me.Prestress.WriteXML(x, "userPrestress")
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Unknown element names fall through the Select and are ignored, so the child order in the
    ''' file does not matter. Beam and reinforcement elements are appended to the existing lists, so
    ''' the lists must be empty before reading, or the loaded items add to those already present.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        For Each o As Xml.XmlNode In xL.ChildNodes
            Select Case o.LocalName
                Case "Name" : Name = o.InnerText
                Case "D" : Depth = CSng(o.InnerText)
                Case "hc" : CoverDepth = CSng(o.InnerText)
                Case "Nlong" : Nlong = CSng(o.InnerText)
                Case "Along" : Along = CSng(o.InnerText)
                Case "Nbundle" : Nbundle = CSng(o.InnerText)
                Case "Atrans" : Atrans = CSng(o.InnerText)
                Case "Strans" : Strans = CSng(o.InnerText)
                Case "Ieq" : Ieq = CSng(o.InnerText)
                Case "Aeq" : Aeq = CSng(o.InnerText)
                Case "ConcreteId" : ConcreteId = CInt(o.InnerText)
                Case "SteelRebarId" : SteelRebarId = CInt(o.InnerText)
                Case "nameLong" : nameLong = o.InnerText
                Case "nameTrans" : nameTrans = o.InnerText
                Case "ShearSpace" : ShearSpace = CDbl(o.InnerText)
                Case "ClearanceType" : ClearanceType = CInt(o.InnerText)
                Case "hcClear" : hcClear = CSng(o.InnerText)

                Case "hasSteelBeams" : hasSteelBeams = CBool(o.InnerText)
                Case "PositionedSteelBeam"
                    Me.PositionedBeams.Add(New SectionModule.PositionedSteelBeam)
                    ReadPositionedSteelBeamXML(Me.PositionedBeams(Me.PositionedBeams.Count - 1), o)
                Case "hasUserDefinedReinforcement" : hasUserDefinedReinforcement = CBool(o.InnerText)
                Case "UserDefinedReinforcementConfiguration"
                    Me.UserRebars.Add(New SectionModule.ReinforcementLayer)
                    ReadReinforcementLayerXML(o, Me.UserRebars(Me.UserRebars.Count - 1))
                Case "userPrestress" : Me.Prestress.ReadXML(o.ChildNodes)
            End Select
        Next
        ' The analysis section is rebuilt after all fields are loaded, so it matches the file
        ' rather than the constructor defaults.
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' SectionConcreteSection is a new object on every call, so nothing from an earlier
    ''' parametrization carries over. The top and bottom bar groups receive the same bar, count,
    ''' cover and clearance. The user layers and beams are deep copies, so later edits to this
    ''' object's lists do not reach the analysis section until this method runs again.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()
        SectionConcreteSection = New SectionModule.ConcreteSection(0)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = 8
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId
        SectionConcreteSection.Height = Depth
        SectionConcreteSection.RStop(0).CentreCoord = CoverDepth
        ' ReDim without Preserve leaves RStop with a single empty slot, and the next line fills it
        ' with a new RebarGroup before any of its members are set. RSbot(0) is not reallocated, so
        ' it must already exist in a fresh ConcreteSection.
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = Math.Sqrt(4 * Along / Math.PI)
        SectionConcreteSection.RStop(0).Bar.Name = nameLong
        SectionConcreteSection.RStop(0).Bar.SteelArea = Along
        SectionConcreteSection.RStop(0).Position2 = Nlong
        SectionConcreteSection.RStop(0).CentreCoord = CoverDepth
        SectionConcreteSection.RSbot(0).Bar.Diameter = Math.Sqrt(4 * Along / Math.PI)
        SectionConcreteSection.RSbot(0).Bar.Name = nameLong
        SectionConcreteSection.RSbot(0).Bar.SteelArea = Along
        SectionConcreteSection.RSbot(0).Position2 = Nlong
        SectionConcreteSection.RSbot(0).CentreCoord = CoverDepth
        SectionConcreteSection.RSbot(0).Cclear = hcClear
        SectionConcreteSection.RStop(0).Cclear = hcClear
        SectionConcreteSection.ClearanceType = ClearanceType
        SectionConcreteSection.ShearRebar.SteelArea = Atrans
        SectionConcreteSection.ShearRebar.Name = nameTrans
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Atrans / Math.PI)
        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            ' The list is cleared first so that each layer is added once. Every new slot is then
            ' replaced by a copy of the matching user layer.
            Call SectionConcreteSection.UserRebars.Clear()
            For i As Integer = 1 To UserRebars.Count
                SectionConcreteSection.UserRebars.Add(New SectionModule.ReinforcementLayer)
                SectionConcreteSection.UserRebars(i - 1) = copyReinforcmentLayer(UserRebars(i - 1))
            Next
        End If
        SectionConcreteSection.HasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                SectionConcreteSection.SteelBeams.Add(copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If
        Prestress.Copy(SectionConcreteSection.Prestress)
    End Sub

    ''' <summary>
    ''' This reverses ParametrizationConcreteSection, but it reads only the top group RStop(0), so
    ''' values held only in RSbot are not taken over. Nbundle, Strans and ShearSpace are left
    ''' unchanged. Both lists are cleared before copying, and a Nothing source list simply leaves
    ''' them empty.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef source As SectionModule.ConcreteSection)
        Name = source.Name
        Depth = source.Height
        CoverDepth = source.RStop(0).CentreCoord
        Along = source.RStop(0).Bar.SteelArea
        Nlong = source.RStop(0).Position2
        nameLong = source.RStop(0).Bar.Name
        Atrans = source.ShearRebar.SteelArea
        nameTrans = source.ShearRebar.Name
        ConcreteId = source.ConcMatIndex
        SteelRebarId = source.RebarMatIndex
        hcClear = source.RStop(0).Cclear
        ClearanceType = source.ClearanceType
        UserRebars.Clear()
        hasUserDefinedReinforcement = source.UseUserRebars
        If hasUserDefinedReinforcement AndAlso Not source.UserRebars Is Nothing Then
            For i As Integer = 1 To source.UserRebars.Count
                UserRebars.Add(copyReinforcmentLayer(source.UserRebars(i - 1)))
            Next
        End If
        PositionedBeams.Clear()
        hasSteelBeams = source.HasSteelBeams
        If hasSteelBeams AndAlso Not source.SteelBeams Is Nothing Then
            For i As Integer = 1 To source.SteelBeams.Count
                PositionedBeams.Add(copyPositionedSteelBeam(source.SteelBeams(i - 1)))
            Next
        End If
        source.Prestress.Copy(Me.Prestress)
    End Sub


#Region "Detailed Section"

    ''' <summary>
    ''' SectionConcreteSection must already be built, because it supplies the material strengths.
    ''' The index i selects the entry of SlabDesign.MaterialCodes used for the design values. Two
    ''' section states are produced. The primary one is built directly from SectionConcreteSection
    ''' with the parameter 0.1. The YY one is built from the separate ConcreteSectionCopy with 0.01
    ''' and with the second-to-last envelope flag set to False.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal i)
        DetailedSection = New SectionAnalysis.SectionState
        Dim phiS As Double
        phiS = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
        Call SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Call SectionConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(i))
        Call DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0.1, True, True, True, 0, True, 3, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Call DetailedSection.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteSection, SlabDesign.MaterialCodes(i), phiS, CountryLookup.Project3D.GeneralInfo, True, True, 0.1)

        ConcreteSectionCopy = New SectionModule.ConcreteSection(0)

        ' The copy is taken before the YY preparation, so SetFcFy and Pass_Fcd_Fyd on the copy
        ' leave the primary section object untouched.
        Call SectionConcreteSection.Copy(ConcreteSectionCopy)
        Call ConcreteSectionCopy.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Call ConcreteSectionCopy.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(i))
        DetailedSectionYY = New SectionAnalysis.SectionState
        Call DetailedSectionYY.SetFromConcreteSection(ConcreteSectionCopy, 0.01, True, True, True, 0, True, 3, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Call DetailedSectionYY.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, ConcreteSectionCopy, SlabDesign.MaterialCodes(i), phiS, CountryLookup.Project3D.GeneralInfo, True, False, 0.01)
    End Sub

    ''' <summary>
    ''' ParametrizationConcreteDetailedSection must run first, or DetailedSection is Nothing. The
    ''' result is the one-element array that Calculate_CombinedSTRChecks fills for the given design
    ''' and frtX.
    ''' </summary>
    Public Function GetChecks(ByVal design, ByVal frtX)
        Dim retChecks(0) As SlabDesign.ConcreteCheckResults
        Call DetailedSection.Calculate_CombinedSTRChecks(design, retChecks, frtX, True)
        Return retChecks
    End Function

    Public Function GetChecksYY(ByVal design, ByVal frtX)
        Dim retChecks(0) As SlabDesign.ConcreteCheckResults
        Call DetailedSectionYY.Calculate_CombinedSTRChecks(design, retChecks, frtX, True)
        Return retChecks
    End Function

    Public Function getConcreteSection()
        Return SectionConcreteSection
    End Function

    Public Function getDetailedSection()
        Return DetailedSection
    End Function

    Public Function getDetailedSectionYY()
        Return DetailedSectionYY
    End Function

#End Region

#Region "UNIT CONVERSION"

    ''' <summary>
    ''' The conversion is applied to the analysis section, and every field is then reloaded from it.
    ''' Both representations therefore end up in the new units, and the lists are replaced by copies
    ''' of the converted ones.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        Me.ParametrizationFromConcreteSection(Me.SectionConcreteSection)
    End Sub

#End Region


    ''' <summary>
    ''' The text is selected by the code a, from 0 to 3. Any other value reaches the end of the
    ''' function without a Return and yields Nothing. For code 1, the profile text is collected but
    ''' the returned string does not include it.
    ''' </summary>
    Public Function quickSummary(ByVal a As Integer)
        If a = 0 Then
            Return "Circular Section"
        ElseIf a = 1 Then
            If hasSteelBeams And PositionedBeams.Count > 0 Then
                Dim description As String = ""
                For i As Integer = 1 To PositionedBeams.Count
                    description &= " IPE " & PositionedBeams(i - 1).SteelSection.DES
                Next
                Return "Circular Concrete Section With steel profiles"
            Else
                Return "Circular Concrete Section"
            End If
        ElseIf a = 2 Then
            Return "Arboloy Steel Tube"
        ElseIf a = 3 Then
            Return "Circular Tubolar Pile D= " & Depth & MOD_3D_Project.GeneralInfo.d
        End If
    End Function

    ''' <summary>
    ''' The result is a 3×2 string array in which column 1 holds a label and column 0 its value. Row
    ''' 0 gives the pile and its diameter with the unit suffix, row 1 the section kind with the
    ''' profile designations, and row 2 the reinforcement text. The value in row 2 depends on
    ''' hasUserDefinedReinforcement.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal quick As Boolean = False, Optional ByRef scalingfactor As Single = 0, Optional ByRef angle As Single = 0) As Object
        Dim coso(2, 1) As String
        coso(1, 1) = "Circular Arboloy Tube Section"
        If hasSteelBeams And PositionedBeams.Count > 0 Then
            Dim description As String = ""
            For i As Integer = 1 To PositionedBeams.Count
                description &= " " & PositionedBeams(i - 1).SteelSection.DES
            Next
            coso(1, 0) = "Circular Concrete Section With steel profiles: " & description
        Else
            coso(1, 0) = "Circular Concrete Section"
        End If
        coso(0, 1) = "Circular Tubolar Pile"
        coso(0, 0) = "D= " & Depth & MOD_3D_Project.GeneralInfo.d
        coso(2, 1) = "Section Reinforcement"
        If hasUserDefinedReinforcement Then
            coso(2, 0) = Nlong & " rebars Ø " & nameLong
        Else
            coso(2, 0) = "Automatically reinforced according to Eurocode 2, procedure 6.1 of UNI/NAD"
        End If
        Return coso
    End Function

    ''' <summary>
    ''' The total is the concrete circle area times the concrete g, plus the steel g of entry 0
    ''' times the area of every beam, interior or not. It is then divided by the product of the
    ''' first design section's Water.Height and ProjectInfo.v.
    ''' </summary>
    Public Function getMass() As Object
        Dim Res As Double = Math.PI * Depth ^ 2 / 4 * CountryLookup.Concrete(ConcreteId).g
        If hasSteelBeams Then
            For i As Integer = 1 To PositionedBeams.Count
                Res += CountryLookup.Steel(0).g * PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        Return Res / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.v)
    End Function

    ''' <summary>
    ''' The section and its materials are emitted through the print methods. The ByRef counters are
    ''' advanced afterwards so that the next section gets fresh ids. Lengths scale by x, areas by x²
    ''' and inertias by x⁴. Forces and stresses share one factor, which is 1/x² for unit system 1
    ''' and s otherwise.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        Dim unitFactor As Double = MOD_3D_Project.GeneralInfo.x ^ 2
        Dim inertiafactor As Double = MOD_3D_Project.GeneralInfo.x ^ 4
        Dim lengthFactor As Double = MOD_3D_Project.GeneralInfo.x
        Dim forceFactor As Double
        If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
            forceFactor = 1 / (MOD_3D_Project.GeneralInfo.x ^ 2)
        Else
            forceFactor = (MOD_3D_Project.GeneralInfo.s)
        End If
        Dim stressFactor As Double = forceFactor
        Dim Along As Single = Me.Along
        Dim Nlong As Single = Me.Nlong

        'concrete material
        Dim conc As New HelixPile.concPopovic
        conc.id = materialId
        conc.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * stressFactor, 0.35, CountryLookup.Concrete(ConcreteId).E * forceFactor)
        conc.printmaterial(conc.id)
        Dim uncon As New HelixPile.concPopovic
        uncon.id = materialId + 1
        uncon.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * stressFactor, 0.35, CountryLookup.Concrete(ConcreteId).E * forceFactor)
        uncon.printmaterial(uncon.id)
        Dim steelMat As New HelixPile.steel01
        steelMat.id = materialId + 2
        steelMat.inputsteel(CountryLookup.RebarSteel(SteelRebarId).Fc * stressFactor, CountryLookup.RebarSteel(SteelRebarId).E * forceFactor)
        steelMat.printmaterial(steelMat.id)
        Dim sect As New HelixPile.concreteCirc
        sect.inputConcreteCircular(conc.id, uncon.id, steelMat.id,
                                   Me.Depth * lengthFactor, Me.CoverDepth * lengthFactor, Nlong,
                                   Along * unitFactor,
                                   CountryLookup.Concrete(ConcreteId).E * forceFactor)
        If Me.hasSteelBeams Then
            ' Each beam gets its own steel01 material with id materialId + 2 + i. This is done for
            ' every beam, interior or not. Type 0 is sent as an I-profile with J, type 1 as a
            ' pipe, and type 2 as a hollow section whose two sides are both D. Any other type gets
            ' a material but no geometry.
            For i As Integer = 1 To Me.PositionedBeams.Count
                Dim B As SteelBeamXml.SteelBeamSection = Me.PositionedBeams(i - 1).SteelSection
                Dim steelbeam As New HelixPile.steel01
                steelbeam.id = materialId + 2 + i
                steelbeam.inputsteel(B.Fy * stressFactor, B.E * forceFactor)
                steelbeam.printmaterial(steelbeam.id)
                If B.Type = 0 Then
                    sect.InputIbeam(steelbeam.id, B.bf * lengthFactor, B.D * lengthFactor, B.tw * lengthFactor, B.tf * lengthFactor, B.E * forceFactor, B.J * inertiafactor)
                ElseIf B.Type = 1 Then
                    sect.InputPipe(steelbeam.id, B.D * lengthFactor, B.tP * lengthFactor, B.E * forceFactor)
                ElseIf B.Type = 2 Then
                    sect.InputHS(steelbeam.id, B.D * lengthFactor, B.D * lengthFactor, B.tP * lengthFactor, B.E * forceFactor)
                End If
            Next
        End If
        Dim EI As Double
        ' The value is E/(2·(1 + 0.35)) times π·D⁴/32, which is the shear modulus times the polar
        ' second moment of a solid circle, so it is a torsional stiffness. Despite its name, EI
        ' holds this value.
        EI += CountryLookup.Concrete(ConcreteId).E * forceFactor / (2 * (1 + 0.35)) * (Math.PI * Me.Depth ^ 4 / 32)
        sect.PrintSection(sectionId, EI)
        OpenseesSectionid = sectionId
        sectionId += 1
        ' The step is 3 plus the beam count. For example, materialId 10 with two beams uses ids 10
        ' to 14, and the next section starts at 15. The count comes from the list even when
        ' hasSteelBeams is False.
        materialId += 3 + Me.PositionedBeams.Count

    End Sub

    ''' <summary>
    ''' subd is the index of this section's first vertex in the shared vertex buffer. Every index
    ''' builder offsets from it. The side indices connect to the ring stored just before it, so they
    ''' are requested only when includeSide is set.
    ''' </summary>
    Public Function DrawSection3D(ByVal x, y, z, subd, includeSide, lx, ly, lz, ang, Optional ByVal colortype = 0)
        Dim storage As New HelixPile.SectionGraphicsStorage
        storage.Sectionvertices = SectionVertices(x, y, z, lx, ly, lz)
        storage.Wirevertices = SectionWireVertices(x, y, z, lx, ly, lz, ang)
        storage.Sectionindices = SectionIndices(subd)
        storage.Sectioncolors = SectionColors(colortype)  ' Triangle color coding.
        storage.Wireindices = WireIndices(subd)
        storage.Wirecolors = WireColors()  ' Triangle color coding.
        If includeSide Then
            storage.SideIndices = SideIndices(subd)
            storage.WireSideIndices = WireSideIndices(subd)
        End If
        storage.renderingstyle = 1
        Return storage
    End Function

    ''' <summary>
    ''' The result is 27 floats. Eight rim points sit at angles j·45° for j = 1 to 8, so the first
    ''' is at 45° and the eighth at 0°, and the centre is stored last at vertex 8. The diameter is
    ''' scaled by GeneralInfo.x, and all nine points are then rotated about the centre by the three
    ''' start angles.
    ''' </summary>
    Public Function SectionVertices(ByVal x, ByVal y, ByVal z, ByVal startRotationx, ByVal startRotationy, ByVal startRotationz)
        Dim subvert As Integer = 8
        Dim vert((subvert + 1) * 3 - 1) As Single
        Dim diamsub As Double = Me.Depth * MOD_3D_Project.GeneralInfo.x
        For j As Integer = 1 To subvert
            vert(3 * (j - 1)) = x + diamsub / 2 * Math.Cos(j / subvert * 2 * Math.PI)
            vert(3 * (j - 1) + 1) = y + diamsub / 2 * Math.Sin(j / subvert * 2 * Math.PI)
            vert(3 * (j - 1) + 2) = z
        Next
        vert(3 * subvert) = x
        vert(3 * subvert + 1) = y
        vert(3 * subvert + 2) = z
        For i As Double = 1 To vert.Count / 3
            Call rotatePoint(vert(3 * (i - 1)), vert(3 * (i - 1) + 1), vert(3 * (i - 1) + 2), x, y, z, startRotationx, startRotationy, startRotationz)
        Next
        Return vert
    End Function

    ''' <summary>
    ''' The ring is filled as a fan of 8 triangles, each from the centre vertex subd + 8 to two
    ''' neighbouring rim vertices. The final triangle closes rim vertex 7 back to 0. With subd = 0
    ''' this gives (8,0,1), (8,1,2) and so on up to (8,7,0).
    ''' </summary>
    Public Function SectionIndices(ByVal subd)
        Dim subvert As Integer = 8
        Dim ind(subvert * 3 - 1) As Integer
        For j As Integer = 1 To subvert - 1
            ind(3 * (j - 1)) = subd + subvert
            ind(3 * (j - 1) + 1) = subd + j - 1
            ind(3 * (j - 1) + 2) = subd + j
        Next
        ind(3 * (subvert - 1)) = subd + subvert
        ind(3 * (subvert - 1) + 1) = subd + subvert - 1
        ind(3 * (subvert - 1) + 2) = subd + 0
        Return ind
    End Function

    ''' <summary>
    ''' Each of the 9 vertices gets one RGB triple. Type 0 gives equal grey channels of −0.3 +
    ''' 0.7·sin(iπ/9), so i = 1 gives about −0.06 and i = 9 gives −0.3. Any other type gives a red
    ''' channel of 0.5 − 0.3·cos(2πi/9), with green and blue at zero.
    ''' </summary>
    Public Function SectionColors(ByVal type As Object)
        Dim subvert As Integer = 8
        Dim colors((subvert + 1) * 3 - 1) As Single
        If type = 0 Then
            For i As Integer = 1 To subvert + 1
                colors(3 * i - 3) = CSng(-0.3 + Math.Sin(i * Math.PI / (subvert + 1)) * 0.7)
                colors(3 * i - 2) = CSng(-0.3 + Math.Sin(i * Math.PI / (subvert + 1)) * 0.7)
                colors(3 * i - 1) = CSng(-0.3 + Math.Sin(i * Math.PI / (subvert + 1)) * 0.7)
            Next
        Else
            For i As Integer = 1 To subvert + 1
                colors(3 * i - 3) = CSng(0.5 - Math.Cos(i * 2 * Math.PI / (subvert + 1)) * 0.3)
                colors(3 * i - 2) = 0.0!
                colors(3 * i - 1) = 0.0!
            Next
        End If
        Return colors
    End Function

    ''' <summary>
    ''' The side wall between this ring and the previous one is built as 8 quads of two triangles
    ''' each, 48 indices in all. The previous section's 9 vertices must occupy the 9 slots directly
    ''' before subd, so subd must be at least 9. With subd = 9, the first quad is (9,10,0) and
    ''' (0,1,10).
    ''' </summary>
    Public Function SideIndices(ByVal subd)
        Dim subvert As Integer = 8
        Dim ind(subvert * 6 - 1) As Integer
        Dim offset As Integer = subvert + 1
        For j As Integer = 1 To subvert - 1
            ind(6 * (j - 1)) = subd + (j - 1)
            ind(6 * (j - 1) + 1) = subd + j
            ind(6 * (j - 1) + 2) = subd + j - 1 - offset
            ind(6 * (j - 1) + 3) = subd + j - 1 - offset
            ind(6 * (j - 1) + 4) = subd + j - offset
            ind(6 * (j - 1) + 5) = subd + j
        Next
        ind(6 * (subvert - 1)) = subd + 0
        ind(6 * (subvert - 1) + 1) = subd + (subvert - 1)
        ind(6 * (subvert - 1) + 2) = subd + 0 - offset
        ind(6 * (subvert - 1) + 3) = subd + 0 - offset
        ind(6 * (subvert - 1) + 4) = subd + (subvert - 1) - offset
        ind(6 * (subvert - 1) + 5) = subd + (subvert - 1)
        Return ind
    End Function

    ''' <summary>
    ''' This matches SectionVertices except that ang/2 is added to the scaled diameter, which moves
    ''' the radius out by ang/4. For example, a diameter of 1 and ang = 0.02 give a radius of 0.505,
    ''' which keeps the outline slightly outside the filled face.
    ''' </summary>
    Public Function SectionWireVertices(ByVal x, ByVal y, ByVal z, ByVal startRotationx, ByVal startRotationy, ByVal startRotationz, ByVal ang)
        Dim subvert As Integer = 8
        Dim vert((subvert + 1) * 3 - 1) As Single
        Dim diamsub As Double = Me.Depth * MOD_3D_Project.GeneralInfo.x + (ang / 2)
        For j As Integer = 1 To subvert
            vert(3 * (j - 1)) = x + diamsub / 2 * Math.Cos(j / subvert * 2 * Math.PI)
            vert(3 * (j - 1) + 1) = y + diamsub / 2 * Math.Sin(j / subvert * 2 * Math.PI)
            vert(3 * (j - 1) + 2) = z
        Next
        vert(3 * subvert) = x
        vert(3 * subvert + 1) = y
        vert(3 * subvert + 2) = z
        For i As Double = 1 To vert.Count / 3
            Call rotatePoint(vert(3 * (i - 1)), vert(3 * (i - 1) + 1), vert(3 * (i - 1) + 2), x, y, z, startRotationx, startRotationy, startRotationz)
        Next
        Return vert
    End Function

    ''' <summary>
    ''' The rim is drawn as 8 line segments between neighbouring vertices, with the last segment
    ''' joining 0 and 7. The centre vertex is not used.
    ''' </summary>
    Public Function WireIndices(ByVal subd)
        Dim subvert As Integer = 8
        Dim ind(subvert * 2 - 1) As Integer
        For j As Integer = 1 To subvert - 1
            ind(2 * (j - 1)) = subd + (j - 1)
            ind(2 * (j - 1) + 1) = subd + j
        Next
        ind(2 * (subvert - 1)) = subd + 0
        ind(2 * (subvert - 1) + 1) = subd + subvert - 1
        Return ind
    End Function

    ''' <summary>
    ''' All 9 vertices are set to black, as 27 zero components.
    ''' </summary>
    Public Function WireColors()
        Dim subvert As Integer = 8
        Dim colors((subvert + 1) * 3 - 1) As Single
        For i As Integer = 1 To subvert + 1
            colors(3 * i - 3) = 0.0!
            colors(3 * i - 2) = 0.0!
            colors(3 * i - 1) = 0.0!
        Next
        Return colors
    End Function

    ''' <summary>
    ''' Each of the 8 rim vertices is joined by a line to the matching vertex of the previous ring,
    ''' 9 slots earlier, so the same layout rule as in SideIndices applies.
    ''' </summary>
    Public Function WireSideIndices(ByVal subd)
        Dim subvert As Integer = 8
        Dim ind(subvert * 2 - 1) As Integer
        For j As Integer = 1 To subvert
            ind(2 * (j - 1)) = subd + (j - 1)
            ind(2 * (j - 1) + 1) = subd + (j - 1) - (subvert + 1)
        Next
        Return ind
    End Function

    ''' <summary>
    ''' The point is moved so the centre is at the origin, rotated about z, then x, then y, and
    ''' moved back. Because these rotations do not commute, changing their order changes the result.
    ''' Angles are in radians, and a zero angle skips its step. For example, (1,0,0) about the
    ''' origin with angz = π/2 becomes (0,1,0).
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal centerX, ByVal centerY, ByVal centerZ, ByVal angx, ByVal angy, ByVal angz)
        x = x - centerX
        y = y - centerY
        z = z - centerZ
        Dim xx, yy, zz As Single
        If angz <> 0 Then
            xx = x * Math.Cos(angz) - y * Math.Sin(angz)
            yy = x * Math.Sin(angz) + y * Math.Cos(angz)
            x = xx
            y = yy
        End If
        If angx <> 0 Then
            yy = y * Math.Cos(angx) - z * Math.Sin(angx)
            zz = y * Math.Sin(angx) + z * Math.Cos(angx)
            z = zz
            y = yy
        End If
        If angy <> 0 Then
            zz = z * Math.Cos(angy) - x * Math.Sin(angy)
            xx = z * Math.Sin(angy) + x * Math.Cos(angy)
            x = xx
            z = zz
        End If
        x = x + centerX
        y = y + centerY
        z = z + centerZ
    End Sub

    Public Sub adjustNumVertexes()

    End Sub

End Class
