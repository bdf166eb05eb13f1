' Models an octagonal reinforced-concrete pile section that can also hold positioned steel beams,
' user-defined rebar layers and prestress. The public fields hold the editable values.
' ParametrizationConcreteSection rebuilds a ConcreteSection from those fields, and
' ParametrizationFromConcreteSection copies one back; ModifyUnits depends on that round trip.
' Gross area, inertia, depth, perimeter and mass are worked out from D on each call, with
' modular-ratio terms for the steel beams, and they feed an ElasticSection.
' ParametrizationConcreteDetailedSection builds the two SectionState objects, one at angle 0 and
' one at 90 degrees, so it must run before GetChecks or GetChecksYY. The rest of the class writes
' and reads XML, prints OpenSees materials and a section, and builds octagon vertex, index and
' colour arrays for 2D and 3D drawing.
Imports System.Math
Imports System.Xml
Imports DeepExLinkCsharp
Imports MOD_Concrete
Imports MOD_ConcreteDetailSection
Imports MOD_ConcreteSections
Imports MOD_Elastic_Section
Imports MOD_Loads
Imports HelixPile.MOD_3D_Project
Imports MOD_GRPD_Design_Codes
Imports MOD_SteelBeams

''' <summary>
''' Octagonal pile section. D is measured across the flats, and one side of the octagon is D/(√2+1),
''' which is about 0.4142·D.
''' </summary>
Friend Class ConcreteOctaSec
    Inherits ParentSection
    ' SteelSection.Type codes as lining2DGraphics draws them: 0 I/W beam, 1 pipe, 2 box (RHS).
    Private Enum ST_Beam_Type
        Wbox = 0
        Pipe = 1
        RHS = 2
    End Enum
    ' ConcreteSection.Type code of the octagon, as ReinforcedConcreteSection2 (the octagon pile section) sets it.
    Private Enum ConcSecType
        Octagon = 8
    End Enum

    ''' <summary>
    ''' Written to XML as SectionType and copied by cloneMe. Nothing else in this class reads it.
    ''' </summary>
    Public SectionType As Integer = 2

    ''' <summary>
    '''Overall depth of the octagon concrete section
    ''' </summary>
    Public D As Single

    ''' <summary>
    ''' Centre coordinate of the longitudinal rebar ring. It goes to both rebar groups of the
    ''' ConcreteSection, the 2D drawing and the OpenSees fiber section. The constructor default is 5
    ''' with D = 50.
    ''' </summary>
    Public hc As Single
    ''' <summary>
    '''Specific clearance from outer concrete to the center of longitudinal steel in octagon concrete section
    ''' </summary>
    Public hcClear As Single

    ''' <summary>
    ''' Clearance type: 0 = hcClear is specified, 1 = hcClear is equal to the longitudinal rebar bundle diameter, 2 = hcClear is equal to the longitudinal rebar anchorage length
    ''' </summary>
    Public ClearanceType As Integer

    ''' <summary>
    '''Number of longitudinal steel rebars in the octagon concrete section
    ''' </summary>
    Public Nlong As Single

    ''' <summary>
    '''Area of a single longitudinal rebar in the octagon concrete section
    ''' </summary>
    Public Along As Single
    ''' <summary>
    ''' Passed twice to the section drawing. It is never carried into the ConcreteSection.
    ''' </summary>
    Public Nbundle As Single
    ''' <summary>
    ''' Transverse bar area. The shear rebar diameter is derived from it as √(4·Atrans/π).
    ''' </summary>
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Holds whatever the last getI call returned, and WriteToXML saves it as is.
    ''' </summary>
    Public Ieq As Single
    ''' <summary>
    ''' Holds the result of the last getA or getAbearing call, whichever ran later, because both
    ''' overwrite it. WriteToXML saves that value.
    ''' </summary>
    Public Aeq As Single
    ''' <summary>
    ''' ConcreteId indexes ModMain.Concrete and SteelRebarId indexes ModMain.RebarSteel.
    ''' CheckMaterialIndexes clamps both to the upper bound of their array.
    ''' </summary>
    Public ConcreteId As Integer
    Public SteelRebarId As Integer
    Public nameLong As String
    Public nameTrans As String
    Public ShearSpace As Double
    ''' <summary>
    ''' Replaced with a new object each time ParametrizationConcreteSection runs. A reference taken
    ''' earlier through getConcreteSection keeps pointing at the old object.
    ''' </summary>
    Friend SectionConcreteSection As ConcreteSection
    ''' <summary>
    ''' Built only by ParametrizationConcreteDetailedSection, and Nothing until that call.
    ''' DetailedSection uses angle 0. The YY pair works on a copy of SectionConcreteSection at π/2.
    ''' </summary>
    Friend DetailedSection As SectionAnalysis.SectionState
    Friend SectionConcreteSectionYY As ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    ''' <summary>
    ''' If true, the reinforcement is manually defined by the user
    ''' </summary>
    Public hasUserDefinedReinforcement As Boolean
    ''' <summary>
    ''' Only used when hasUserDefinedReinforcement is True. Cloning, XML writing and parametrization
    ''' all skip the list otherwise.
    ''' </summary>
    Public UserRebars As New List(Of ReinforcementLayer)

    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Steel beams inside the concrete. All beams add to getI, getMass and the OpenSees section.
    ''' Only beams with IsInterior = False count toward area, depth, perimeter and
    ''' getExternalMaterial.
    ''' </summary>
    Public PositionedBeams As New List(Of PositionedSteelBeam)

    Public PRS As New PrestressParameters

    '''''' 3D GRAPHICS
    Public SectionGraphics As New GraphicsConcreteOCta
    Public SideGraphics As New GraphicsConcreteOctaSide
    ''' <summary>
    ''' These counts fit an 8-sided section with a centre vertex: 9 vertices × 3 coordinates = 27, 8
    ''' fan triangles × 3 = 24, 8 side quads × 6 = 48, and 8 segments × 2 = 16 for both the rim loop
    ''' and the side wires.
    ''' </summary>
    Public numVertex As Integer = 27
    Public numIndices As Integer = 24
    Public numSideNdices As Integer = 48
    Public numWireIndices As Integer = 16
    Public numWireSideIndices As Integer = 16


    ''' <summary>
    ''' Defaults are D = 50, hc = 5 and 20 longitudinal bars. Rebar catalogue entry 3 is used for
    ''' longitudinal bars and entry 1 for transverse bars. hcClear and ClearanceType keep their zero
    ''' defaults, which means clearance type "specified". The last step builds
    ''' SectionConcreteSection from these values.
    ''' </summary>
    Public Sub New(ByVal name As Object)
        Me.Name = name
        Me.ConcreteId = 0
        Me.nameLong = MOD_Concrete.Rebars(3).Name
        Me.nameTrans = MOD_Concrete.Rebars(1).Name
        Me.SteelRebarId = 0
        Me.D = 50
        Me.hc = 5
        Me.Nlong = 20
        Me.Along = MOD_Concrete.Rebars(3).SteelArea
        Me.Nbundle = 1
        Me.Atrans = MOD_Concrete.Rebars(1).SteelArea
        Me.Strans = 10
        Me.ShearSpace = 6
        ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Lowers material indexes that are past the end of the loaded material arrays, so that later
    ''' ModMain.Concrete(ConcreteId) lookups stay in range. Negative indexes are not raised. Nothing
    ''' is returned.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes() As Object
        Me.SteelRebarId = System.Math.Min(Me.SteelRebarId, ModMain.RebarSteel.GetUpperBound(0))
        Me.ConcreteId = System.Math.Min(Me.ConcreteId, ModMain.Concrete.GetUpperBound(0))
    End Function

    Public Overrides Function getE()

        Return ModMain.Concrete(Me.ConcreteId).E

    End Function

    ''' <summary>
    ''' 0.828·D² is the octagon area, and the product works out to about 0.0547·D⁴. For D = 50 that
    ''' gives about 341,900. Each beam then adds its modular ratio En/Es times its rotated inertia
    ''' plus its parallel-axis term. Interior beams are included here, unlike in getA.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        'Gross equivalent moment of Inertia for concrete (SAP2000, R18, P178) 
        Me.Ieq = (0.828 * Pow(Me.D, 2)) / 12 * Pow(Me.D, 2) * 0.792893219
        If Me.hasSteelBeams Then
            Dim Es As Single = ModMain.Concrete(Me.ConcreteId).E
            For i = 1 To Me.PositionedBeams.Count
                Dim En As Single = Me.PositionedBeams(i - 1).SteelSection.E
                Dim Ib As Single, Ia As Single, Eta As Single, Aa As Single
                Ib = Me.PositionedBeams(i - 1).SteelSection.Ixx
                Ia = Me.PositionedBeams(i - 1).SteelSection.Iyy
                ' The beam rotation is stored in degrees and converted to radians. With Rotation =
                ' 0, cos(2η) = 1 and the term reduces to Ixx. With Rotation = 90, cos(π) = −1 and
                ' it reduces to Iyy.
                Eta = Me.PositionedBeams(i - 1).SteelSection.Rotation / 360 * PI * 2
                Aa = Me.PositionedBeams(i - 1).SteelSection.A
                ' Moves the beam's inertia to the section axis using CentroidY². The sum is scaled
                ' by En/Es so the steel counts as an equivalent concrete area.
                Me.Ieq = Me.Ieq + En / Es * ((Ib + Ia) / 2 + (Ib - Ia) / 2 * Cos(2 * Eta) + Aa * Me.PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If
        Return Ieq
    End Function

    ''' <summary>
    ''' Octagon area plus En/Es × A for each exterior beam only. For D = 50 with no beams the result
    ''' is 0.828 × 2500 = 2070. The result is also stored in Aeq.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        'Gross equivalent Area for concrete


        Me.Aeq = (0.828 * Pow(Me.D, 2))
        If Me.hasSteelBeams Then
            Dim Es As Single = ModMain.Concrete(Me.ConcreteId).E
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False Then
                    Dim En As Single = Me.PositionedBeams(i - 1).SteelSection.E
                    Me.Aeq = Me.Aeq + En / Es * Me.PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If
        Return Aeq
    End Function

    ''' <summary>
    ''' Same as getA, but exterior beams add their actual steel area with no modular ratio. The
    ''' result also overwrites Aeq.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        'Gross equivalent Area for concrete and actual area of external steel elements
        Me.Aeq = (0.828 * Pow(Me.D, 2))
        If Me.hasSteelBeams Then
            Dim Es As Single = ModMain.Concrete(Me.ConcreteId).E
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False Then
                    Me.Aeq = Me.Aeq + Me.PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If
        Return Aeq
    End Function

    Public Overrides Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
        Return 0
    End Function

    Public Overrides Function getOmega(Optional ByRef tampered = False, Optional ByRef previousSectionid = 0, Optional ByRef Li = 0)
        Return 0
    End Function

    ''' <summary>
    ''' The octagon is treated as symmetric, so getI and getD are each passed for both bending axes.
    ''' The mass is scaled with scaleA, like the area.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal id, ByVal scaleA, ByVal scaleX, ByVal scaleE, ByVal scaleI, Optional ByVal istapered = False, Optional ByRef previoussectionid = 0, Optional ByRef percentage = 1) As Object

        'Octagon Concrete Section
        Dim xsection As New ElasticSection()
        xsection.inputElastic(id, scaleA * Me.getA(), scaleE * Me.getE(), scaleI * Me.getI(), scaleI * Me.getI(), Me.getMass * scaleA, scaleX * Me.getD(), scaleX * Me.getD())
        Return xsection
    End Function

    ''' <summary>
    ''' Returns 0 as soon as one exterior beam is found. It returns 1 when there are no beams, or
    ''' when every beam is interior.
    ''' </summary>
    Public Overrides Function getExternalMaterial()

        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False Then
                    Return 0
                End If
            Next
            Return 1
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Starts from D and takes the larger of D and the depth of each exterior beam whose Type is
    ''' not 0. Type 0 is an I/W beam, so I/W beams never widen the envelope.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Dim d2 As Single = D
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False AndAlso Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                    d2 = Math.Max(d2, Me.PositionedBeams(i - 1).SteelSection.D)
                End If

            Next
        End If
        Return d2

    End Function

    ''' <summary>
    ''' Uses the same rule as getD, so the side dimension is identical to the depth.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal tampered As Boolean = False)
        Dim dside As Single = D
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False AndAlso Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                    dside = Math.Max(dside, Me.PositionedBeams(i - 1).SteelSection.D)
                End If

            Next
        End If
        Return dside
    End Function

    Public Overrides Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Octagon perimeter is 8 sides × D/(√2+1). For D = 50 that is about 165.7. An exterior
        ' pipe or box beam replaces it only when its own perimeter is larger.
        Dim p As Single = D / (Sqrt(2) + 1) * 8
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Me.PositionedBeams(i - 1).IsInterior = False AndAlso Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                    p = Max(p, steelBeamPerimeter(Me.PositionedBeams(i - 1).SteelSection))

                End If
            Next
        End If
        Return p
    End Function

    Public Function getVolume(ByRef isPlugged) As Object

        Return getA()

    End Function

    ''' <summary>
    ''' The constructor has already built SectionConcreteSection from default values. For that
    ''' reason ParametrizationConcreteSection runs again at the end, after every field has been
    ''' copied. Rebar layers and beams are copied only when their flags are set, so the clone's
    ''' lists stay empty otherwise.
    ''' </summary>
    Public Overrides Function cloneMe() As Object
        Dim clone As New ConcreteOctaSec(Me.Name)
        clone.SectionType = Me.SectionType
        clone.D = Me.D

        clone.hc = Me.hc
        clone.hcClear = Me.hcClear
        clone.ClearanceType = Me.ClearanceType

        clone.Nlong = Me.Nlong
        clone.Along = Me.Along

        clone.Nbundle = Me.Nbundle
        clone.Atrans = Me.Atrans
        clone.Strans = Me.Strans

        clone.nameLong = Me.nameLong
        clone.nameTrans = Me.nameTrans
        clone.ConcreteId = Me.ConcreteId
        clone.SteelRebarId = Me.SteelRebarId
        clone.ShearSpace = Me.ShearSpace

        clone.hasUserDefinedReinforcement = Me.hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            For i = 1 To Me.UserRebars.Count
                clone.UserRebars.Add(copyReinforcmentLayer(Me.UserRebars(i - 1)))
            Next
        End If

        'for composite sections
        clone.hasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                clone.PositionedBeams.Add(copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If

        'for prestress
        Me.PRS.Copy(clone.PRS)

        clone.ParametrizationConcreteSection()
        Return clone

    End Function

    Public Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)

        With Me.SectionGraphics
            .define(illustration, illustration.BackColor)
            ' The second argument is the octagon side length. The bar diameter comes from the bar
            ' area through √(4A/π), so A = 1 gives about 1.128.
            .inputDrawdata(D, D / (System.Math.Sqrt(2) + 1), hc, Nbundle, Nlong, System.Math.Sqrt(Along * 4 / PI), Nbundle, Me.PositionedBeams, Me.hasSteelBeams, Me.hasUserDefinedReinforcement, Me.UserRebars, Me.PRS)
            .rendering(graphics)
        End With

    End Sub
    Public Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional ByVal isNonPrismatic As Boolean = False, Optional ByVal previousSectionId As Integer = 0)
        With Me.SideGraphics
            .define(illustration, illustration.BackColor, True, mybuffer)
            ' D and the side length are scaled by ConvDX here. The caller is expected to pass the
            ' remaining lengths already in drawing units.
            .inputDrawdata(D * MOD_3D_Project.GeneralInfo().ConvDX, D / (System.Math.Sqrt(2) + 1) * MOD_3D_Project.GeneralInfo().ConvDX, Lall, DL, pointofAxis, Li, scaleX, scaleY)
            .draw()
        End With

    End Sub


    ''' <summary>
    ''' Numbers and booleans become strings through VB's implicit conversion. ReadFromXML converts
    ''' them back the same way, so both sides rely on the same number format. Ieq and Aeq are saved
    ''' as cached, so they reflect the last getI/getA call.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)

        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", SectionType)
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Me.Name)

        x.WriteElementString("D", Me.D)

        x.WriteElementString("hc", Me.hc)
        x.WriteElementString("Nlong", Me.Nlong)
        x.WriteElementString("Along", Me.Along)
        x.WriteElementString("Nbundle", Me.Nbundle)
        x.WriteElementString("Atrans", Me.Atrans)
        x.WriteElementString("Strans", Me.Strans)

        x.WriteElementString("Ieq", Me.Ieq)
        x.WriteElementString("Aeq", Me.Aeq)

        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)
        x.WriteElementString("nameLong", Me.nameLong)
        x.WriteElementString("nameTrans", Me.nameTrans)
        x.WriteElementString("ShearSpace", Me.ShearSpace)

        x.WriteElementString("ClearanceType", Me.ClearanceType)
        x.WriteElementString("hcClear", Me.hcClear)

        x.WriteElementString("hasUserDefinedReinforcement", Me.hasUserDefinedReinforcement)
        If Me.hasUserDefinedReinforcement Then
            For i = 1 To Me.UserRebars.Count
                WriteReinforcementLayerXML(x, ID, Me.UserRebars(i - 1))
            Next
        End If

        x.WriteElementString("hasSteelBeams", Me.hasSteelBeams)
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                WritePositionedSteelBeamXML(Me.PositionedBeams(i - 1), x, ID)
            Next
        End If

        Me.PRS.WriteXML(x, "PRS")

        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Unknown element names are ignored, including SectionType and UnitSystem. Beams and rebar
    ''' layers are appended to the existing lists, so this method expects a freshly constructed
    ''' instance. The match strings must stay equal to the element names produced by the Write…XML
    ''' helpers. The last step rebuilds SectionConcreteSection.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)

        For Each node As Xml.XmlNode In xL.ChildNodes

            Select Case node.LocalName
                Case "Name" : Me.Name = node.InnerText
                Case "D" : Me.D = node.InnerText
                Case "hc" : Me.hc = node.InnerText
                Case "Nlong" : Me.Nlong = node.InnerText
                Case "Along" : Me.Along = node.InnerText
                Case "Nbundle" : Me.Nbundle = node.InnerText
                Case "Atrans" : Me.Atrans = node.InnerText
                Case "Strans" : Me.Strans = node.InnerText
                Case "Ieq" : Me.Ieq = node.InnerText
                Case "Aeq" : Me.Aeq = node.InnerText
                Case "ConcreteId" : Me.ConcreteId = node.InnerText
                Case "SteelRebarId" : Me.SteelRebarId = node.InnerText
                Case "nameLong" : Me.nameLong = node.InnerText
                Case "nameTrans" : Me.nameTrans = node.InnerText
                Case "ShearSpace" : Me.ShearSpace = node.InnerText
                Case "ClearanceType" : Me.ClearanceType = node.InnerText
                Case "hcClear" : Me.hcClear = node.InnerText
                Case "hasSteelBeams" : Me.hasSteelBeams = node.InnerText
                Case "PositionedSteelBeam"
                    Me.PositionedBeams.Add(New PositionedSteelBeam())
                    ReadPositionedSteelBeamXML(Me.PositionedBeams(Me.PositionedBeams.Count - 1), node)
                Case "hasUserDefinedReinforcement" : Me.hasUserDefinedReinforcement = node.InnerText
                Case "ReinforcementLayer"
                    Me.UserRebars.Add(New ReinforcementLayer())
                    ReadReinforcementLayerXML(node, Me.UserRebars(Me.UserRebars.Count - 1))
                Case "PrestressParameters"
                    Me.PRS.ReadXML(node.ChildNodes)
            End Select
        Next

        Me.ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Builds a new ConcreteSection from the fields. The octagon type code is 8. Both the top and
    ''' bottom rebar groups get the same Nlong bars at hc, each with bar diameter √(4·Along/π).
    ''' Strans, ShearSpace and Nbundle are not passed on. Any DetailedSection built before this call
    ''' still refers to the previous object and must be regenerated.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()

        Me.SectionConcreteSection = New ConcreteSection(1)
        Me.SectionConcreteSection.Name = Me.Name
        Me.SectionConcreteSection.Type = ConcSecType.Octagon
        Me.SectionConcreteSection.ConcMatIndex = Me.ConcreteId
        Me.SectionConcreteSection.RebarMatIndex = Me.SteelRebarId
        Me.SectionConcreteSection.Height = Me.D
        Me.SectionConcreteSection.RStop(0).CentreCoord = Me.hc
        ' RStop is resized to one element and given a fresh RebarGroup. CentreCoord is set again
        ' further down on that new group.
        ReDim Me.SectionConcreteSection.RStop(0)
        Me.SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        Me.SectionConcreteSection.RStop(0).Bar.Diameter = Math.Sqrt(4 * Me.Along / Math.PI)
        Me.SectionConcreteSection.RStop(0).Bar.Name = Me.nameLong
        Me.SectionConcreteSection.RStop(0).Bar.SteelArea = Me.Along
        Me.SectionConcreteSection.RStop(0).Position2 = Me.Nlong
        Me.SectionConcreteSection.RStop(0).CentreCoord = Me.hc

        Me.SectionConcreteSection.RSbot(0).Bar.Diameter = Math.Sqrt(4 * Me.Along / Math.PI)
        Me.SectionConcreteSection.RSbot(0).Bar.Name = Me.nameLong
        Me.SectionConcreteSection.RSbot(0).Bar.SteelArea = Me.Along
        Me.SectionConcreteSection.RSbot(0).Position2 = Me.Nlong
        Me.SectionConcreteSection.RSbot(0).CentreCoord = Me.hc

        Me.SectionConcreteSection.RSbot(0).Cclear = Me.hcClear
        Me.SectionConcreteSection.RStop(0).Cclear = Me.hcClear
        Me.SectionConcreteSection.ClearanceType = Me.ClearanceType


        Me.SectionConcreteSection.ShearRebar.SteelArea = Me.Atrans
        Me.SectionConcreteSection.ShearRebar.Name = Me.nameTrans
        Me.SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Me.Atrans / Math.PI)

        Me.SectionConcreteSection.UseUserRebars = Me.hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            ' The list is cleared first so that repeated calls do not stack copies. Each
            ' placeholder layer is replaced straight away by a copy, so the ConcreteSection never
            ' shares layer objects with this class.
            Me.SectionConcreteSection.UserRebars.Clear()
            For i = 1 To Me.UserRebars.Count
                Me.SectionConcreteSection.UserRebars.Add(New ReinforcementLayer())
                Me.SectionConcreteSection.UserRebars(i - 1) = copyReinforcmentLayer(Me.UserRebars(i - 1))
            Next
        End If

        Me.SectionConcreteSection.HasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                Me.SectionConcreteSection.SteelBeams.Add(copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If

        Me.PRS.Copy(Me.SectionConcreteSection.Prestress)

    End Sub

    ''' <summary>
    ''' Inverse of ParametrizationConcreteSection. It reads only the top group RStop(0), not RSbot.
    ''' Nbundle, Strans and ShearSpace keep their current values. Both lists are cleared and then
    ''' refilled only when the flag is set and the source list is not Nothing.
    ''' SectionConcreteSection is not rebuilt here.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As ConcreteSection)
        Me.Name = concretesection.Name
        Me.D = concretesection.Height
        Me.hc = concretesection.RStop(0).CentreCoord
        Me.Along = concretesection.RStop(0).Bar.SteelArea
        Me.Nlong = concretesection.RStop(0).Position2
        Me.nameLong = concretesection.RStop(0).Bar.Name
        Me.Atrans = concretesection.ShearRebar.SteelArea
        Me.nameTrans = concretesection.ShearRebar.Name
        Me.ConcreteId = concretesection.ConcMatIndex
        Me.SteelRebarId = concretesection.RebarMatIndex

        Me.hcClear = concretesection.RStop(0).Cclear
        Me.ClearanceType = concretesection.ClearanceType

        Me.UserRebars.Clear()

        Me.hasUserDefinedReinforcement = concretesection.UseUserRebars
        If Me.hasUserDefinedReinforcement AndAlso Not concretesection.UserRebars Is Nothing Then

            For i = 1 To concretesection.UserRebars.Count
                Me.UserRebars.Add(copyReinforcmentLayer(concretesection.UserRebars(i - 1)))
            Next
        End If

        Me.PositionedBeams.Clear()
        Me.hasSteelBeams = concretesection.HasSteelBeams
        If Me.hasSteelBeams AndAlso Not concretesection.SteelBeams Is Nothing Then

            For i = 1 To concretesection.SteelBeams.Count
                Me.PositionedBeams.Add(copyPositionedSteelBeam(concretesection.SteelBeams(i - 1)))
            Next
        End If

        concretesection.Prestress.Copy(Me.PRS)


    End Sub


    ''' <summary>
    ''' SectionConcreteSection must already exist. Material strengths are set, then design strengths
    ''' for ConcreteCodes(ConcCodeIndex), then the section state at angle 0 and its envelope. The YY
    ''' state repeats these steps on a copy at π/2, so the two analyses do not share one
    ''' ConcreteSection.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal ConcCodeIndex)
        DetailedSection = New SectionAnalysis.SectionState
        Dim phi_bar As Double = GFRP_DesignCode.Return_PHI_MAT(True, True)
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)

        SectionConcreteSection.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSection.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSection, ConcreteCodes(ConcCodeIndex), phi_bar, MOD_3D_Project.Project3D.GeneralInfo)

        SectionConcreteSectionYY = New ConcreteSection(1)
        SectionConcreteSection.Copy(SectionConcreteSectionYY)

        SectionConcreteSectionYY.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSectionYY.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(SectionConcreteSectionYY, PI / 2, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSectionYY.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSectionYY, ConcreteCodes(ConcCodeIndex), phi_bar, MOD_3D_Project.Project3D.GeneralInfo, , True, PI / 2)

    End Sub
    ''' <summary>
    ''' Needs ParametrizationConcreteDetailedSection to have run, otherwise DetailedSection is
    ''' Nothing. A one-slot result array is passed to the combined check and then returned.
    ''' </summary>
    Public Function GetChecks(ByVal Myl, ByVal Fstr1) As Object
        Dim ConcreteChecks(0) As ConcreteCheckResults
        Me.DetailedSection.Calculate_CombinedSTRChecks(Myl, ConcreteChecks, Fstr1, True)
        Return ConcreteChecks
    End Function
    ''' <summary>
    ''' Same as GetChecks, but uses the π/2 section state.
    ''' </summary>
    Public Function GetChecksYY(ByVal Myl, ByVal Fstr1) As Object
        Dim ConcreteChecks(0) As ConcreteCheckResults
        Me.DetailedSectionYY.Calculate_CombinedSTRChecks(Myl, ConcreteChecks, Fstr1, True)
        Return ConcreteChecks
    End Function
    Public Function getConcreteSection() As Object
        Return Me.SectionConcreteSection
    End Function
    Public Function getDetailedSection() As Object
        Return Me.DetailedSection
    End Function
    Public Function getDetailedSectionYY() As Object
        Return Me.DetailedSectionYY
    End Function

    ''' <summary>
    ''' Units are converted only through SectionConcreteSection and then read back. Fields not read
    ''' back by ParametrizationFromConcreteSection, such as Nbundle, Strans and ShearSpace, are left
    ''' unconverted.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

        Me.SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(Me.SectionConcreteSection)

    End Sub

    ''' <summary>
    ''' Type 0 and 2 return row labels, and Type 1 and 3 return their values. Any other Type returns
    ''' Nothing. Type 1 reports "Composite" only when the flag is set and at least one beam is
    ''' present.
    ''' </summary>
    Public Function quickSummary(ByVal Type As Integer)

        If Type = 0 Then

            Return " Section "
        ElseIf Type = 1 Then

            If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
                Dim des As String = ""
                For i = 1 To Me.PositionedBeams.Count


                    des += ", " + Me.PositionedBeams(i - 1).SteelSection.DES
                Next
                Return "Composite Octagon Concrete"
            Else
                Return " Octagon Concrete"
            End If

        ElseIf Type = 2 Then
            Return "Section Dimensions"
        ElseIf Type = 3 Then
            Return "D=" + CStr(Me.D) + MOD_3D_Project.GeneralInfo().UnitD

        End If

    End Function

    ''' <summary>
    ''' Returns a 3×2 grid of label/value rows for shape, dimensions and reinforcement. For example,
    ''' with D = 50 and 20 bars the rows read "D=50" plus the unit label, and "20 " followed by
    ''' nameLong.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0) As Object
        Dim sectionDescriptin(2, 1) As String
        sectionDescriptin(0, 0) = "Shape"
        If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
            Dim des As String = ""
            For i = 1 To Me.PositionedBeams.Count


                des += ", " + Me.PositionedBeams(i - 1).SteelSection.DES
            Next
            sectionDescriptin(0, 1) = "Composite Octagon Concrete section with" + des

        Else
            sectionDescriptin(0, 1) = " Octagon Concrete section"

        End If

        sectionDescriptin(1, 0) = "Section Dimensions"
        sectionDescriptin(1, 1) = "D=" + CStr(Me.D) + MOD_3D_Project.GeneralInfo().UnitD

        sectionDescriptin(2, 0) = "Section Reinforcement"

        If Not hasUserDefinedReinforcement Then
            sectionDescriptin(2, 1) = Me.Nlong & " " & Me.nameLong
        Else
            sectionDescriptin(2, 1) = "User Defined"
        End If

        Return sectionDescriptin


    End Function
    ''' <summary>
    ''' Uses the area of a circle of diameter D, about 1963.5 for D = 50, times the concrete unit
    ''' weight g. Each beam, interior or not, adds steel g × A. The sum is divided by the first
    ''' design section's Water.Height times its ConvG.
    ''' </summary>
    Public Function getMass()

        Dim mc = (Math.PI * Me.D ^ 2 / 4) * ModMain.Concrete(Me.ConcreteId).g
        If Me.hasSteelBeams Then
            For jj = 1 To Me.PositionedBeams.Count
                mc += CountryLookup.Steel(0).g * Me.PositionedBeams(jj - 1).SteelSection.A
            Next
        End If
        Return mc / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.ConvG)

    End Function
#Region "OpenSeesCodeGeneration"
    ''' <summary>
    ''' Prints OpenSees definitions and advances both id counters so the next section gets fresh
    ''' ids. Lengths are scaled by ConvDX, areas by ConvDX² and inertia by ConvDX⁴. Stresses use
    ''' 1/ConvDX² in SI units and ConvE otherwise.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        Dim convE As Double
        Dim convI As Double = MOD_3D_Project.GeneralInfo().ConvDX ^ 4
        Dim convA As Double = MOD_3D_Project.GeneralInfo().ConvDX ^ 2
        Dim convX As Double = MOD_3D_Project.GeneralInfo().ConvDX
        If MOD_3D_Project.GeneralInfo().UnitSystem = eUnitSystem.International Then
            convE = 1 / (MOD_3D_Project.GeneralInfo().ConvDX) ^ 2
        Else
            convE = MOD_3D_Project.GeneralInfo().ConvE
        End If
        Dim convFc As Double = convE

        Dim X As Single = Me.Along
        Dim Y As Single = Me.Nlong

        ' Material ids are laid out as materialId and materialId+1 for concrete, materialId+2 for
        ' rebar, and materialId+2+jj for beam jj. For example, materialId = 10 with two beams uses
        ' ids 10 to 14 and leaves materialId at 15.
        Dim concrete1 As New concPopovic
        concrete1.id = materialId
        concrete1.inputconcrete(ModMain.Concrete(Me.ConcreteId).Fc * convFc, 0.002, ModMain.Concrete(Me.ConcreteId).E * convE)
        concrete1.printmaterial(concrete1.id)

        Dim concrete2 As New concPopovic
        concrete2.id = materialId + 1
        concrete2.inputconcrete(ModMain.Concrete(Me.ConcreteId).Fc * convFc, 0.002, ModMain.Concrete(Me.ConcreteId).E * convE)
        concrete2.printmaterial(concrete2.id)

        Dim steel3 As New steel01
        steel3.id = materialId + 2
        steel3.inputsteel(ModMain.RebarSteel(Me.SteelRebarId).Fc * convFc, ModMain.RebarSteel(Me.SteelRebarId).E * convE)
        steel3.printmaterial(steel3.id)

        Dim myconectublar As New concreteCirc
        ' The fiber section gets D, hc, the bar count (Y = Nlong) and the single-bar area
        ' converted to output units (X = Along).
        myconectublar.inputConcreteCircular(concrete1.id, concrete2.id, steel3.id, Me.D * convX, Me.hc * convX, Y, X * convA, ModMain.Concrete(Me.ConcreteId).E * convE)


        Dim I33 As Double
        If Me.hasSteelBeams Then
            For jj = 1 To Me.PositionedBeams.Count
                Dim steelBeam = Me.PositionedBeams(jj - 1).SteelSection
                Dim steel3a As New steel01
                steel3a.id = materialId + 2 + jj
                steel3a.inputsteel(steelBeam.Fy * convFc, steelBeam.E * convE)
                steel3a.printmaterial(steel3a.id)
                ' A beam whose Type matches none of the three codes still gets a printed material,
                ' but no geometry is added to the section. Box beams pass D for both width and
                ' depth.
                If steelBeam.Type = ST_Beam_Type.Wbox Then
                    myconectublar.InputIbeam(steel3a.id, steelBeam.bf * convX, steelBeam.D * convX, steelBeam.tw * convX, steelBeam.tf * convX, steelBeam.E * convE, steelBeam.J * convI)
                ElseIf steelBeam.Type = ST_Beam_Type.Pipe Then

                    myconectublar.InputPipe(steel3a.id, steelBeam.D * convX, steelBeam.tP * convX, steelBeam.E * convE)

                ElseIf steelBeam.Type = ST_Beam_Type.RHS Then

                    myconectublar.InputHS(steel3a.id, steelBeam.D * convX, steelBeam.D * convX, steelBeam.tP * convX, steelBeam.E * convE)

                End If

            Next
        End If
        ' Adds the circular-section elastic stiffness E·πD⁴/64 divided by 1.4 to I33, and
        ' PrintSection receives that value.
        I33 += ModMain.Concrete(Me.ConcreteId).E * convE / 1.4 * (Math.PI * Me.D ^ 4 / 64)


        myconectublar.PrintSection(sectionId, I33)


        Me.OpenseesSectionid = sectionId
        sectionId += 1

        materialId += 3 + Me.PositionedBeams.Count

    End Sub
#End Region
#Region "Load in Graphics"
#Region "Rigid Link Drawing"

    ''' <summary>
    ''' Assembles one cross-section for the 3D view. vertexId is the index of this section's first
    ''' vertex in the shared vertex buffer. Side faces and side wires join this ring to the ring at
    ''' vertexId − 9. For that reason connectWithPrevious needs the previous section's 9 vertices
    ''' placed directly before this one.
    ''' </summary>
    Function DrawSection3D(ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)
        Dim output As New SectionGraphicsStorage

        output.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        output.Wirevertices = SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, wireOffset)

        output.Sectionindices = SectionIndices(vertexId)
        output.Sectioncolors = SectionColors(color)

        output.Wireindices = WireIndices(vertexId)
        output.Wirecolors = WireColors()


        If connectWithPrevious Then

            output.SideIndices = SideIndices(vertexId)
            output.WireSideIndices = WireSideIndices(vertexId)
        End If

        output.renderingstyle = GraphicsObjectInt.Trianglerendering
        Return output

    End Function
    ''' <summary>
    ''' Eight rim points at 45° steps starting at 45°, with circumradius D·ConvDX/2, followed by the
    ''' centre point as the 9th vertex. All 9 points are then rotated about the centre. Index i = 8
    ''' gives angle 2π, so the last rim point lies on the +x axis.
    ''' </summary>
    Public Function SectionVertices(ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)
        Dim n = 8
        Dim tempsectionVertices(3 * (n + 1) - 1) As Single
        Dim r As Double = Me.D * MOD_3D_Project.GeneralInfo().ConvDX
        For i = 1 To n

            tempsectionVertices(3 * (i - 1)) = xc + r / 2 * Math.Cos(i / n * 2 * PI)
            tempsectionVertices(3 * (i - 1) + 1) = yc + r / 2 * Math.Sin(i / n * 2 * PI)
            tempsectionVertices(3 * (i - 1) + 2) = zc
        Next
        tempsectionVertices(3 * n) = xc
        tempsectionVertices(3 * n + 1) = yc
        tempsectionVertices(3 * n + 2) = zc

        For i = 1 To tempsectionVertices.Count / 3
            Me.rotatePoint(tempsectionVertices(3 * (i - 1)), tempsectionVertices(3 * (i - 1) + 1), tempsectionVertices(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return tempsectionVertices
    End Function
    ''' <summary>
    ''' Fans 8 triangles from the centre vertex, vertexId + 8. For example, with vertexId = 18 the
    ''' triangles run from (26, 18, 19) to the closing one (26, 25, 18).
    ''' </summary>
    Function SectionIndices(ByVal vertexId)

        Dim n = 8
        Dim tempsectionIndices(3 * n - 1) As Integer
        For i = 1 To n - 1

            tempsectionIndices(3 * (i - 1)) = vertexId + n
            tempsectionIndices(3 * (i - 1) + 1) = (vertexId + i - 1)
            tempsectionIndices(3 * (i - 1) + 2) = (vertexId + i)

        Next
        tempsectionIndices(3 * (n - 1)) = vertexId + n
        tempsectionIndices(3 * (n - 1) + 1) = (vertexId + n - 1)
        tempsectionIndices(3 * (n - 1) + 2) = (vertexId + 0)

        Return tempsectionIndices
    End Function
    ''' <summary>
    ''' Writes one RGB triple for each of the 9 vertices. Colour 0 gives grey shades that peak near
    ''' mid-rim and return to the base grey at the centre vertex, because sin(π) = 0 there. Any
    ''' other colour gives red only, varying between 0.55 and 0.85.
    ''' </summary>
    Function SectionColors(ByVal color)
        Dim n = 8
        Dim tempsectionColor(3 * (n + 1) - 1) As Single
        If color = 0 Then
            For j = 1 To n + 1
                tempsectionColor(3 * j - 3) = 0.6627450980392157 + Math.Sin(j * PI / (n + 1)) * 0.23
                tempsectionColor(3 * j - 2) = 0.6627450980392157 + Math.Sin(j * PI / (n + 1)) * 0.23
                tempsectionColor(3 * j - 1) = 0.6627450980392157 + Math.Sin(j * PI / (n + 1)) * 0.23
            Next
        Else
            For j = 1 To n + 1
                tempsectionColor(3 * j - 3) = 0.7 - Math.Cos(j * 2 * PI / (n + 1)) * 0.15
                tempsectionColor(3 * j - 2) = 0
                tempsectionColor(3 * j - 1) = 0
            Next
        End If

        Return tempsectionColor
    End Function

    ''' <summary>
    ''' Two triangles per rim edge join this ring to the previous ring, which starts 9 vertices
    ''' earlier. For example, vertexId = 9 gives (9, 10, 0) and (0, 1, 10) first. Indices would go
    ''' negative if vertexId were below 9.
    ''' </summary>
    Function SideIndices(ByVal vertexId)

        Dim n = 8
        Dim tempsectionIndices(6 * n - 1) As Integer
        For i = 1 To n - 1

            tempsectionIndices(6 * (i - 1)) = vertexId + (i - 1)
            tempsectionIndices(6 * (i - 1) + 1) = vertexId + (i)
            tempsectionIndices(6 * (i - 1) + 2) = vertexId + (i) - 1 - (n + 1)
            tempsectionIndices(6 * (i - 1) + 3) = vertexId + (i) - 1 - (n + 1)
            tempsectionIndices(6 * (i - 1) + 4) = vertexId + (i) - (n + 1)
            tempsectionIndices(6 * (i - 1) + 5) = vertexId + (i)

        Next
        tempsectionIndices(6 * (n - 1)) = vertexId + (0)
        tempsectionIndices(6 * (n - 1) + 1) = vertexId + (n - 1)
        tempsectionIndices(6 * (n - 1) + 2) = vertexId + (0) - (n + 1)
        tempsectionIndices(6 * (n - 1) + 3) = vertexId + (0) - (n + 1)
        tempsectionIndices(6 * (n - 1) + 4) = vertexId + (n - 1) - (n + 1)
        tempsectionIndices(6 * (n - 1) + 5) = vertexId + (n - 1)

        Return tempsectionIndices
    End Function

#End Region
#Region "Rigid Link Wire Drawing"
    ''' <summary>
    ''' Same layout as SectionVertices, but offset/2 is added before halving, so the rim radius
    ''' grows by offset/4. For example, D·ConvDX = 1 with offset 0.1 gives a radius of 0.525 instead
    ''' of 0.5, keeping the wires just outside the faces.
    ''' </summary>
    Function SectionWireVertices(ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal offset)
        Dim n = 8
        Dim tempsectionVertices(3 * (n + 1) - 1) As Single
        Dim r As Double = Me.D * MOD_3D_Project.GeneralInfo().ConvDX + offset / 2
        For i = 1 To n

            tempsectionVertices(3 * (i - 1)) = xc + r / 2 * Math.Cos(i / n * 2 * PI)
            tempsectionVertices(3 * (i - 1) + 1) = yc + r / 2 * Math.Sin(i / n * 2 * PI)
            tempsectionVertices(3 * (i - 1) + 2) = zc
        Next
        tempsectionVertices(3 * n) = xc
        tempsectionVertices(3 * n + 1) = yc
        tempsectionVertices(3 * n + 2) = zc

        For i = 1 To tempsectionVertices.Count / 3
            Me.rotatePoint(tempsectionVertices(3 * (i - 1)), tempsectionVertices(3 * (i - 1) + 1), tempsectionVertices(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return tempsectionVertices
    End Function

    ''' <summary>
    ''' Seven segments around the rim, plus (vertexId, vertexId + 7) to close the loop. The centre
    ''' vertex is not used.
    ''' </summary>
    Function WireIndices(ByVal vertexId)
        Dim n = 8
        Dim tempsectionbeamIndices(2 * n - 1) As Integer

        For i = 1 To n - 1

            tempsectionbeamIndices(2 * (i - 1)) = vertexId + (i - 1)
            tempsectionbeamIndices(2 * (i - 1) + 1) = vertexId + (i)

        Next
        tempsectionbeamIndices(2 * (n - 1)) = vertexId + 0
        tempsectionbeamIndices(2 * (n - 1) + 1) = vertexId + n - 1

        Return tempsectionbeamIndices
    End Function
    ''' <summary>
    ''' All 9 vertices are drawn black.
    ''' </summary>
    Function WireColors()
        Dim n = 8
        Dim tempsectionColor(3 * (n + 1) - 1) As Single
        For j = 1 To n + 1
            tempsectionColor(3 * j - 3) = 0
            tempsectionColor(3 * j - 2) = 0
            tempsectionColor(3 * j - 1) = 0
        Next
        Return tempsectionColor
    End Function
    ''' <summary>
    ''' Eight segments, each joining rim vertex k of this ring to the same vertex of the previous
    ''' ring at k − 9.
    ''' </summary>
    Function WireSideIndices(ByVal vertexId)
        Dim n = 8
        Dim tempsectionbeamIndices(2 * n - 1) As Integer

        For i = 1 To n

            tempsectionbeamIndices(2 * (i - 1)) = vertexId + (i - 1)
            tempsectionbeamIndices(2 * (i - 1) + 1) = vertexId + (i - 1) - (n + 1)

        Next

        Return tempsectionbeamIndices
    End Function

#End Region
    ''' <summary>
    ''' Rotates a point about (xc, yc, zc) in radians, first about z, then x, then y. Changing that
    ''' order would change the result. Zero angles are skipped. Intermediate values are held as
    ''' Single, and the results are written back into the caller's variables through ByRef.
    ''' </summary>
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)
        Dim tempx1 As Single, tempy1 As Single, tempz1 As Single


        x -= xc
        y -= yc
        z -= zc

        If thetaz <> 0 Then
            tempx1 = (x * Math.Cos(thetaz) - y * Math.Sin(thetaz))
            tempy1 = (x * Math.Sin(thetaz) + y * Math.Cos(thetaz))
            x = tempx1
            y = tempy1
        End If
        If thetax <> 0 Then
            tempy1 = (y * Math.Cos(thetax) - z * Math.Sin(thetax))
            tempz1 = (y * Math.Sin(thetax) + z * Math.Cos(thetax))
            z = tempz1
            y = tempy1
        End If
        If thetay <> 0 Then
            tempz1 = (z * Math.Cos(thetay) - x * Math.Sin(thetay))
            tempx1 = (z * Math.Sin(thetay) + x * Math.Cos(thetay))
            x = tempx1
            z = tempz1
        End If

        x += xc
        y += yc
        z += zc

    End Sub
#End Region
    Public Sub adjustNumVertexes()

    End Sub
End Class
